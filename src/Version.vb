' Gates commands on licensing and, separately, on how many rebars or marks the active drawing
' holds. IsOk asks LicenseManager to run its check and returns that manager's LicenseOk flag.
' CheckNumOf counts one object type in the active document and compares the count with a stop
' limit and then a warning limit. It may show a FormVersion dialog through ShowDialog and records
' the outcome in the shared mIsOk field.
Imports System.Windows.Forms

Public Class Version

    Public Enum AutoRebarVersion
        Trial
        Full
    End Enum

    Public Enum AlertType
        Alert
        StopIt
        UnavailableCommand
    End Enum


    Public Const CurrentRelease As String = "2.1"
    Public Const CurrentVersion As AutoRebarVersion = AutoRebarVersion.Full

    ''' <summary>
    ''' Counts are compared with &gt;= and the stop test runs before the warning test, so 3 rebars
    ''' take the stop branch, while 2 pass with no dialog.
    ''' </summary>
    Private Const MaxNumOfRebarsWarning As Integer = 3
    Private Const MaxNumOfRebarStop As Integer = 3

    Private Const MaxNumOfMarksWarning As Integer = 3
    Private Const MaxNumOfMarksStop As Integer = 3
    ''' <summary>
    ''' Outcome of the last CheckNumOf call, shared by all callers; set False only when a stop limit
    ''' is reached.
    ''' </summary>
    Private Shared mIsOk As Boolean

    Public Shared ReadOnly Property IsOk(ByVal makeCommandUnavailableInTrialMode As Boolean, _
                                ByVal typeOfArebObjtoCheck As Utility.TypeOfAutoRebarObject) As Boolean
        Get

            ' CheckLicense is called before LicenseOk is read, on every access of the property.
            LicenseManager.CheckLicense()

            Return LicenseManager.LicenseOk

        End Get

    End Property

    Private Shared Sub CheckNumOf(ByVal typeOfArebObj As Utility.TypeOfAutoRebarObject)

        Dim num As Integer

        Dim mdoc As Autodesk.AutoCAD.ApplicationServices.Document = _
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Select Case typeOfArebObj
            Case Utility.TypeOfAutoRebarObject.Rebar
                num = EditorAutoRebar.CountRebars(mdoc)

                If num >= MaxNumOfRebarStop Then
                    ShowDialog(AlertType.StopIt, Utility.TypeOfAutoRebarObject.Rebar)
                    mIsOk = False

                ElseIf num >= MaxNumOfRebarsWarning Then
                    ShowDialog(AlertType.Alert, Utility.TypeOfAutoRebarObject.Rebar)
                    mIsOk = True
                Else
                    mIsOk = True
                End If


            Case Utility.TypeOfAutoRebarObject.Mark
                num = EditorAutoRebar.CountMarks(mdoc)

                If num >= MaxNumOfMarksStop Then
                    ShowDialog(AlertType.StopIt, Utility.TypeOfAutoRebarObject.Mark)
                    mIsOk = False

                ElseIf num >= MaxNumOfMarksWarning Then
                    ShowDialog(AlertType.Alert, Utility.TypeOfAutoRebarObject.Mark)
                    mIsOk = True
                Else
                    mIsOk = True
                End If
            Case Utility.TypeOfAutoRebarObject.MarkCall
                mIsOk = True
            Case Else
                mIsOk = True
        End Select


    End Sub

    Private Shared Sub ShowDialog(ByVal at As AlertType, ByVal typeOfObj As Utility.TypeOfAutoRebarObject)
        Dim form As New FormVersion
        form.AlertType = at
        form.AlertObject = typeOfObj
        ' ShowModalDialog blocks until the form closes, so AlertType and AlertObject must be set
        ' before it and Dispose runs only afterwards.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(form)
        form.Dispose()
    End Sub


End Class
