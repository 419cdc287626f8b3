''' <summary>
''' Empty abstract base that groups the point and angle-radius input classes under one type.
''' </summary>
Public MustInherit Class Input

End Class
