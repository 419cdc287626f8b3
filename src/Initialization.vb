' Hooks into AutoCAD's extension-application lifecycle, but both Initialize and Terminate are
' empty, so loading runs no setup.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Public Class Initialization
    Implements IExtensionApplication
    Public Sub Initialize() Implements IExtensionApplication.Initialize

    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate

    End Sub
End Class
