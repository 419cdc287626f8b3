
''' <summary>
''' The licence check: arLicense (CommandLicenseX) and the three commands that call Version.IsOk
''' first. The stand-in licence server (stubs/licence-server) refuses every licence; with no server
''' the licence is refused too. The stand-in is started at the address the setting
''' Store.Item.LicenseServer holds (its default, on this machine).
''' </summary>
Public Class LicenceTests

    <Fact>
    Public Sub ArLicenseIsRefusedByTheStandInServer()
        Using server = LicenceServer.Server.Start(zalranex.AutoRebarX.LicenseOfficer.ServerAddress)
            Dim output = Session.Script("arLicense", "ANY-KEY-1", "*Cancel*")
            Assert.Contains("Enter license key", output)
            Assert.Contains("Dialog ""AutoRebar License Manager"":" & vbLf & "  TextBoxLicense = License: ANY-KEY-1 ", output)
            Assert.Contains("License not valid. License refused by the licence server stand-in.", output)
        End Using
        Assert.Equal("ANY-KEY-1", zalranex.AutoRebarX.LicenseOfficer.RegistryLicense)
    End Sub

    <Fact>
    Public Sub ArLicenseIsRefusedWithNoServer()
        Dim output = Session.Script("arLicense", "ANY-KEY-2", "*Cancel*")
        Assert.Contains("License not valid. The license server " & zalranex.AutoRebarX.LicenseOfficer.ServerAddress & " could not be reached", output)
        Assert.False(zalranex.AutoRebarX.LicenseOfficer.RegistryLicenseIsValid)
    End Sub

    <Theory>
    <InlineData("Callout")>
    <InlineData("LinkDimension")>
    <InlineData("ExplodeAll")>
    Public Sub CommandStopsAtTheLicenceCheck(command As String)
        Dim output = Session.Script(command, "ANY-KEY-3", "*Cancel*")
        ' The licence dialog is the last thing the command does: no prompt or message box follows
        ' it before the host prints the drawing.
        Dim lines = output.Split(ControlChars.Lf).ToList()
        Dim dialog = lines.FindIndex(Function(l) l.StartsWith("  TextBoxLicense = License: ANY-KEY-3 "))
        Assert.Contains("License not valid.", lines(dialog))
        Assert.Equal("Layers:", lines(dialog + 1))
    End Sub

    <Fact>
    Public Sub BehindTheCheckCalloutAndLinkDimensionDoTheirJobs()
        ' A bar (18) with a mark (1A), its callout (1C), then a dimension (1D) linked to the mark.
        Dim output = Session.Script("Rebar", "16", "0,0", "1000,0", "1000,500", "",
                                    "Mark", "18 500,0", "500,100", "900,100",
                                    "PlaceCallout", "1A", "2000,0", "2500,0",
                                    "DIMLINEAR", "0,0", "1000,0", "500,-300",
                                    "LinkMarkToDimension", "1A", "1D")
        Assert.Contains("1C AcDbLine layer AutoRebar - Calls (2000,0,0) (2500,0,0)" & vbLf & "    xdata AReb.Call: 1 0 0 0 0 1A 50", output)
        Assert.Contains("Mark successfully linked to dimension. Range = 1000 mm", output)
        Assert.Contains("xdata AReb.Mark: 1 18 0 0  50 1 1 0 0 1 0 1D 1C", output)
        Assert.Contains("xdata AReb.Dimension: 1A", output)
    End Sub

End Class
