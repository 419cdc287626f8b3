' Builds the unsaved objects for one mark and draws them through DrawMe. A MarkSymbol holding the
' mark number is placed at p1, and the given strings follow it as DBText along the direction from
' p1 to p2. Everything goes into DBObjects, which DrawMe passes to Utility.AddToBTR for the named
' block table record.
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Public Class MarkObjects
   Dim mDatabase As Database
   Public ReadOnly Property Database As Database
      Get
         Return mDatabase
      End Get
   End Property
   Dim mDBObjects As DBObjectCollection
   ''' <summary>
   ''' Created on first access, so the constructor can add to it without initialising it first.
   ''' </summary>
   Public ReadOnly Property DBObjects As DBObjectCollection
      Get
         If mDBObjects = Nothing Then
            mDBObjects = New DBObjectCollection
         End If
         Return mDBObjects
      End Get
   End Property

   Friend Sub New(ByVal db As Database, ByVal markNumber As String, ByVal strings As List(Of String), ByVal textHeigth_ud As Double, ByVal textStyleId As ObjectId, ByVal p1 As Point3d, ByVal p2 As Point3d)
      mDatabase = db
      Dim XAxisMark As Vector3d
      ' When p1 and p2 coincide there is no direction, so the world X axis is used instead of
      ' normalising a zero vector.
      If p1.Equals(p2) Then XAxisMark = Vector3d.XAxis Else XAxisMark = (p1.GetVectorTo(p2)).GetNormal
      Dim YAxisMark As Vector3d = XAxisMark.GetPerpendicularVector
      Dim rot As Double = Utility.AngleFromVaToVb(Vector3d.XAxis, XAxisMark) 'rad
      Dim sy As New MarkSymbol(db, markNumber, textHeigth_ud, p1, rot)
      ' The symbol is built centred on p1. Shifting it by half its width along the mark axis and
      ' half its height across it puts p1 at its corner instead.
      sy.Move((0.5 * sy.SymbolWidth) * XAxisMark + (0.5 * sy.SymbolHeigh) * YAxisMark)
      For Each dbo As DBObject In sy.DBObjects
         DBObjects.Add(dbo)
      Next
      ' -------------------------------------------------------------------------------
      Dim dist As Double = Options.Current.LocalDimension.UnitarOffset * textHeigth_ud
      Dim D As Double = 2 * dist
      Dim p As Point3d = p1 + (sy.SymbolWidth + D) * XAxisMark + dist * YAxisMark
      ' This is the room left for the texts between the symbol and p2. When p1 equals p2 it is
      ' negative, so any texts will stack.
      Dim Lmax As Double = p1.GetVectorTo(p2).Length - (sy.SymbolWidth + D)
      'ottengo le lunghezze delle stringhe
      Dim lengthStrings As New List(Of Double)
      Dim dbtexts As New List(Of DBText)
      For Each str As String In strings
         If Not str = "" Then
            Dim t As New DBText
            t.TextStyleId = textStyleId
            t.Height = textHeigth_ud
            t.TextString = str
            t.Position = p
            ' Extents are read before Rotation is set, so the X span is the unrotated string
            ' length.
            Dim ext As Extents3d = t.GeometricExtents
            lengthStrings.Add(ext.MaxPoint.X - ext.MinPoint.X)
            t.Rotation = rot
            dbtexts.Add(t)
         End If
      Next
      'ottengo la lunghezza totale del testo
      Dim LTotText As Double = 0
      For Each l As Double In lengthStrings
         LTotText += l
      Next
      ' Consecutive strings are separated by D, so n strings need n-1 gaps. For example, lengths
      ' 10 and 6 with D = 1 give 17.
      LTotText += (lengthStrings.Count - 1) * D
      'controllo se il testo supera il limite
      For i As Integer = 2 To dbtexts.Count
         ' The first text keeps position p. If the texts fit, each later one starts D past the end
         ' of the previous one along the mark axis. Otherwise it goes one text height plus D below
         ' the previous one, giving a vertical list.
         If LTotText <= Lmax Then
            dbtexts(i - 1).Position = dbtexts(i - 2).Position + (lengthStrings(i - 2) + D) * XAxisMark
         Else
            dbtexts(i - 1).Position = dbtexts(i - 2).Position - (textHeigth_ud + D) * YAxisMark
         End If
      Next
      For Each t As DBText In dbtexts
         DBObjects.Add(t)
      Next
   End Sub
   Public Sub DrawMe(ByVal blockTableRecordName As String)
      Utility.AddToBTR(Database, DBObjects, blockTableRecordName)
   End Sub

End Class
