''' <summary>One test for each of the program's jobs, through the window as a user runs it.</summary>
Public Class JobTests

    Private Const Sccm2007 As String = "4.00.6487.2000"

    ''' <summary>
    ''' Saved settings are written before Open, so the window loads them while it opens. The asserts
    ''' expect RadioButton3 to win over RadioButton1 and CheckMP to start checked, even though no
    ''' setting for CheckMP is written here.
    ''' </summary>
    <Fact>
    Public Sub OpeningShowsTheTabsTheSavedSettingsAndATimeStampedName()
        Using run As New Harness()
            Harness.Settings("SiteServer") = "SAVEDSERVER"
            Harness.Settings("User") = "corp\saved"
            Harness.Settings("Radio1") = False
            Harness.Settings("Radio3") = True
            Harness.Settings("DMP") = False
            run.Open()
            ' The three tab captions must appear in exactly this order.
            Assert.Equal({"Connection", "Points and Components", "Options"}, run.Control(Of TabControl)("TabControl1").TabPages.Cast(Of TabPage).Select(Function(page) page.Text))
            Assert.Equal("SAVEDSERVER", run.Control(Of TextBox)("txtServer").Text)
            Assert.Equal("corp\saved", run.Control(Of TextBox)("txtUser").Text)
            Assert.True(run.Control(Of RadioButton)("RadioButton3").Checked)
            Assert.False(run.Control(Of RadioButton)("RadioButton1").Checked)
            Assert.False(run.Control(Of CheckBox)("CheckDMP").Checked)
            Assert.True(run.Control(Of CheckBox)("CheckMP").Checked)
            ' The location defaults to the program folder with a trailing backslash, so a file
            ' name can be added straight after it.
            Assert.Equal(Application.StartupPath & "\", run.Control(Of TextBox)("TxtLocation").Text)
            ' The default name must end with underscore-separated groups of one or two, one or two
            ' and four digits, then three dash-separated groups of one or two digits, then ".vsd".
            Assert.Matches("_\d{1,2}_\d{1,2}_\d{4}_\d{1,2}-\d{1,2}-\d{1,2}\.vsd$", run.Control(Of TextBox)("TxtName").Text)
            Assert.True(run.Form.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' The four sites form a tree: PR1 and PR2 sit under CEN, and SE1 sits under PR1. The expected
    ''' list is depth-first. Each site is dropped and then joined to its parent, so PR2 only comes
    ''' after SE1's whole branch. X stays at 4.25 while Y steps down 8.5, 5.5, 3.5, 1.5. Every site
    ''' server name except the top one is expected upper-cased, and the background is added last as
    ''' shape 8.
    ''' </summary>
    <Fact>
    Public Sub DrawingJoinsEverySiteToItsParentSizesThePageAndSavesIt()
        Using run As New Harness()
            run.Server("CENTRAL", Harness.Site("CEN", 2, "central", "", Sccm2007) & Harness.Site("PR1", 2, "primary1", "CEN", Sccm2007) &
                                  Harness.Site("SE1", 1, "secondary1", "PR1", Sccm2007) & Harness.Site("PR2", 2, "primary2", "CEN", Sccm2007))
            run.Draw("CENTRAL")
            Assert.Equal({"Page SMS Hierarchy, 2 x 9 in",
                          "PageLayout cell 8 = 3", "PageLayout cell 9 = 16", "PageLayout cell 10 = 3", "PageLayout cell 29 = 1",
                          "1 SCCM Primary Main at 4.25, 8.5 on Site: ""\n\n\n\n\nCEN\ncentral\nSCCM 2007""",
                          "2 SCCM Primary at 4.25, 5.5 on Site: ""\n\n\n\n\nPR1\nPRIMARY1\nSCCM 2007""",
                          "3 Dynamic Connector at 0, 0 on Connector, joins 1 to 2",
                          "4 SCCM Secondary at 4.25, 3.5 on Site: ""\n\n\n\n\nSE1\nSECONDARY1\nSCCM 2007""",
                          "5 Dynamic Connector at 0, 0 on Connector, joins 2 to 4",
                          "6 SCCM Primary at 4.25, 1.5 on Site: ""\n\n\n\n\nPR2\nPRIMARY2\nSCCM 2007""",
                          "7 Dynamic Connector at 0, 0 on Connector, joins 1 to 6",
                          "8 Background world at 0, 0"}, run.Drawing())
            ' The log is expected to name each secondary site by its code and its server as given.
            Assert.Contains("Added Secondary Site: SE1, secondary1 to Visio", run.Log())
            Assert.Contains(run.ListLines, Function(line) line.StartsWith("Connected to CENTRAL"))
            Assert.StartsWith("Finished", run.ListLines.Last())
            ' A successful run shows exactly one box, with caption and text joined by a bar.
            Assert.Equal({"SMSMap 1.5.3|PROCESS COMPLETED"}, run.Boxes)
            ' After a successful draw the form is expected to be disposed, so the window closes
            ' itself.
            Assert.True(run.Form.IsDisposed)
        End Using
    End Sub

    ''' <summary>
    ''' The DNS host name is used both as the server to connect to and as the top site's server. The
    ''' test only needs the top site to be drawn, which shows that connecting to this machine by its
    ''' own name works.
    ''' </summary>
    <Fact>
    Public Sub DrawingConnectsToThisMachineByItsOwnName()
        Using run As New Harness()
            Dim thisMachine As String = System.Net.Dns.GetHostName()
            run.Server(thisMachine, Harness.Site("CEN", 2, thisMachine, "", Sccm2007))
            run.Draw(thisMachine)
            Assert.Contains(run.Drawing(), Function(line) line.StartsWith("1 SCCM Primary Main at 4.25, 8.5 on Site"))
        End Using
    End Sub

    ''' <summary>
    ''' Each row holds the role type as stored, the stencil master expected, the short label and any
    ''' extra attributes. The BDP row reuses "SMS Distribution Point" with IsPeerDP="1", so peer
    ''' points are expected as Branch Distribution Point shapes and the rest as Distribution Point
    ''' shapes.
    ''' </summary>
    <Fact>
    Public Sub EachCheckedRoleBoxDrawsItsServersOnItsLayerJoinedToTheirSite()
        Const Peer As String = "IsPeerDP=""1"" NALPath=""x"""
        Dim roles = {({"SMS SQL Server", "SQL Server", "SQL", ""}), ({"SMS Management Point", "Management Point", "MP", ""}),
                     ({"SMS Server Locator Point", "Server Locator Point", "SLP", ""}), ({"SMS Client Access Point", "Client Access Point", "CAP", ""}),
                     ({"SMS Reporting Point", "Reporting Point", "RP", ""}), ({"SMS Distribution Point", "Distribution Point", "DP", ""}),
                     ({"SMS Distribution Point", "Branch Distribution Point", "BDP", Peer}), ({"SMS Fallback Status Point", "Fallback Status Point", "FSP", ""}),
                     ({"SMS Software Update Point", "Software Update Point", "SUP", ""}), ({"SMS Device Management Point", "Device Management Point", "DMP", ""}),
                     ({"SMS State Migration Point", "State Migration Point", "SMP", ""}), ({"SMS System Health Validator", "System Health Validator", "SHV", ""}),
                     ({"SMS PXE Service Point", "PXE Service Point", "PSP", ""}), ({"AI Update Service Point", "AIS Point", "AIS", ""}),
                     ({"SMS AMT Service Point", "OOB Point", "OOB", ""})}
        Using run As New Harness()
            Dim data As String = Harness.Site("CEN", 2, "central", "", Sccm2007) & Harness.Site("PR1", 2, "primary1", "CEN", Sccm2007) & Harness.Role("CEN", "SMS SRS Reporting Point", "rs1")
            For Each r In roles
                Dim extra As String = If(r(3) = "", "IsPeerDP=""0"" NALPath=""x""", r(3))
                ' Two servers per role on CEN and one on PR1 mean each master should end up with
                ' exactly three shapes, in this order.
                data &= Harness.Role("CEN", r(0), r(2) & "one", extra) & Harness.Role("CEN", r(0), r(2) & "two", extra) & Harness.Role("PR1", r(0), r(2) & "three", extra)
            Next
            run.Server("CENTRAL", data)
            ' Unchecking CheckRS is expected to keep the SRS reporting point rs1 off the drawing,
            ' as checked near the end.
            run.Draw("CENTRAL", Sub() run.Check("CheckRS", False))
            ' Every drawing line starts with its shape number. The only SCCM Primary is PR1, and
            ' its number is needed to check the joins for the THREE servers.
            Dim primary As String = run.Shapes("SCCM Primary").Single().Split(" "c)(0)
            For Each r In roles
                Dim shapes As String() = run.Shapes(r(1))
                ' Splitting on "\n" plus the short label leaves the upper-cased server name. For
                ' example, the label "MP\nMPTHREE" followed by a quote splits to THREE plus the
                ' quote, and trimming the quote gives THREE.
                Assert.Equal({"ONE", "TWO", "THREE"}, shapes.Select(Function(shape) shape.Split({"\n" & r(2)}, StringSplitOptions.None).Last().TrimEnd(""""c)))
                For Each shape In shapes
                    ' Each shape must sit on a layer named after its short label, and its text
                    ' must start with that label, a line break and the label again.
                    Assert.Matches(" on " & r(2) & ": """ & r(2) & "\\n" & r(2), shape)
                    ' Servers ONE and TWO belong to CEN, which is shape 1. THREE belongs to PR1,
                    ' so its connector must start at PR1's shape number.
                    Assert.Contains(run.Drawing(), Function(line) line.EndsWith(", joins " & If(shape.Contains("THREE"), primary, "1") & " to " & shape.Split(" "c)(0)))
                Next
            Next
            Assert.Empty(run.Shapes("RS Point"))
            ' No listed line may start with Error, so every master named in the roles table must
            ' be found.
            Assert.DoesNotContain(run.ListLines, Function(line) line.StartsWith("Error"))
        End Using
    End Sub

    ''' <summary>
    ''' The FEP servers are not given as roles. They come from the site's SmsMapInformation
    ''' configuration item, one Value1 per element, and each is expected on its own layer with the
    ''' server upper-cased.
    ''' </summary>
    <Fact>
    Public Sub FepComponentsComeFromTheSitesConfigurationItem()
        Using run As New Harness()
            run.Server("CENTRAL", Harness.Site("CEN", 2, "central", "", Sccm2007) &
                       "<SMS_SCI_Configuration ItemName=""SmsMapInformation"" SiteCode=""CEN""><FepSrsServer Value1=""srs1"" /><FepDataWarehouseSqlServer Value1=""dw1"" /><FepReportComponent Value1=""rc1"" /></SMS_SCI_Configuration>")
            run.Draw("CENTRAL")
            Assert.Matches(" on FEPSRS: ""FEPSRS\\nSRS1""$", run.Shapes("FEPSRS Point").Single())
            Assert.Matches(" on FEPDW: ""FEPDW\\nDW1""$", run.Shapes("FEPDW Point").Single())
            Assert.Matches(" on FEPRC: ""FEPRC\\nRC1""$", run.Shapes("FEPRC Point").Single())
        End Using
    End Sub

    ''' <summary>
    ''' Only records with Client="1" count. CEN has PC1 and PC2, so 2. PR1 has PC3 and PC4, but PC4
    ''' has Client="0", so 1. The count is expected on a last label line after the version.
    ''' </summary>
    <Fact>
    Public Sub ClientCountEndsEachSiteLabelWithItsClients()
        Using run As New Harness()
            run.Server("CENTRAL", Harness.Site("CEN", 2, "central", "", Sccm2007) & Harness.Site("PR1", 2, "primary1", "CEN", Sccm2007) &
                       "<SMS_R_System Name=""PC1"" Client=""1"" SMSAssignedSites=""CEN"" /><SMS_R_System Name=""PC2"" Client=""1"" SMSAssignedSites=""CEN"" />" &
                       "<SMS_R_System Name=""PC3"" Client=""1"" SMSAssignedSites=""PR1"" /><SMS_R_System Name=""PC4"" Client=""0"" SMSAssignedSites=""PR1"" />")
            run.Draw("CENTRAL", Sub() run.Check("CheckClient", True))
            Assert.EndsWith("\nSCCM 2007\nTotal Resources = 2""", run.Shapes("SCCM Primary Main").Single())
            Assert.EndsWith("\nSCCM 2007\nTotal Resources = 1""", run.Shapes("SCCM Primary").Single())
        End Using
    End Sub

    ''' <summary>
    ''' Each row names a layout radio button and the four page-cell lines expected right after the
    ''' page line. The cell numbers and values are compared only as text.
    ''' </summary>
    <Theory>
    <InlineData("RadioButton4", "8 = 2", "9 = 1", "10 = 1", "29 = 2")>
    <InlineData("RadioButton6", "1 = -1", "8 = 6", "9 = 0", "10 = 2")>
    Public Sub TheChosenLayoutRowIsWrittenIntoThePageCells(ByVal radio As String, ByVal ParamArray cells() As String)
        Using run As New Harness()
            run.Server("CENTRAL", Harness.Site("CEN", 2, "central", "", Sccm2007))
            run.Draw("CENTRAL", Sub() run.Control(Of RadioButton)(radio).Select())
            ' Skip(1) passes over the page line, and Take(4) keeps only the four cell lines.
            Assert.Equal(cells.Select(Function(cell) "PageLayout cell " & cell), run.Drawing().Skip(1).Take(4))
            ' The choice is saved under the button's name without "Button"; for example,
            ' RadioButton4 is saved as Radio4.
            Assert.True(CBool(Harness.Settings(radio.Replace("Button", ""))))
        End Using
    End Sub

    ''' <summary>
    ''' With Visio shown and left open, the drawing must still hold two placed shapes: the top site
    ''' and the background.
    ''' </summary>
    <Fact>
    Public Sub VisioVisibleAndStayOpenStillSaveTheDrawing()
        Using run As New Harness()
            run.Server("CENTRAL", Harness.Site("CEN", 2, "central", "", Sccm2007))
            run.Draw("CENTRAL", Sub()
                                    run.Check("CheckVisio", True)
                                    run.Check("CheckVisioOpen", True)
                                End Sub)
            Assert.Equal(2, run.Drawing().Count(Function(line) line.Contains(" at ")))
            Assert.DoesNotContain(run.ListLines, Function(line) line.StartsWith("Error"))
        End Using
    End Sub

    ''' <summary>
    ''' With debug on, the first box holds the short error. The second box has an empty caption and
    ''' the full exception, including its stack frames.
    ''' </summary>
    <Fact>
    Public Sub DebugFollowsEachErrorBoxWithTheFullException()
        Using run As New Harness()
            run.Draw("NOWHERE", Sub() run.Check("CheckDebug", True))
            Assert.StartsWith("SMSMap 1.5.3|Error = Cannot connect to the site server NOWHERE", run.Boxes(0))
            Assert.StartsWith("|System.IO.IOException: Cannot connect to the site server NOWHERE", run.Boxes(1))
            Assert.Contains("at SMSMap.frmConnect.ConnectToSMS", run.Boxes(1))
        End Using
    End Sub

    ''' <summary>
    ''' Settings changed in the draw hook are saved and reloaded, and then the window is opened
    ''' again to check that they come back. A second draw then shows that RadioButton2's layout row
    ''' is applied.
    ''' </summary>
    <Fact>
    Public Sub SettingsTypedBeforeDrawComeBackAtTheNextStart()
        Using run As New Harness()
            run.Server("CENTRAL", Harness.Site("CEN", 2, "central", "", Sccm2007))
            run.Draw("CENTRAL", Sub()
                                    run.Control(Of RadioButton)("RadioButton2").Select()
                                    run.Check("CheckDMP", False)
                                    run.Check("CheckClient", True)
                                End Sub)
            Harness.Settings.Save()
            Harness.Settings.Reload()
            run.Open()
            Assert.Equal("CENTRAL", run.Control(Of TextBox)("txtServer").Text)
            Assert.Equal("corp\admin", run.Control(Of TextBox)("txtUser").Text)
            ' The password is expected to come back blank, while the server and user name persist.
            Assert.Equal("", run.Control(Of TextBox)("txtPassword").Text)
            Assert.Equal(run.Folder, run.Control(Of TextBox)("TxtLocation").Text)
            Assert.True(run.Control(Of RadioButton)("RadioButton2").Checked)
            Assert.False(run.Control(Of CheckBox)("CheckDMP").Checked)
            Assert.True(run.Control(Of CheckBox)("CheckClient").Checked)
            run.Draw("CENTRAL")
            Assert.Equal({"PageLayout cell 8 = 3", "PageLayout cell 9 = 22", "PageLayout cell 10 = 3", "PageLayout cell 29 = 2"}, run.Drawing().Skip(1).Take(4))
        End Using
    End Sub

    ''' <summary>
    ''' Clicking Cancel must dispose the form without drawing anything.
    ''' </summary>
    <Fact>
    Public Sub CancelClosesTheWindow()
        Using run As New Harness()
            run.Open()
            run.Control(Of Button)("butCancel").PerformClick()
            Assert.True(run.Form.IsDisposed)
        End Using
    End Sub

    ''' <summary>
    ''' Two failed runs must leave two "Start: " entries in the log. Splitting on that marker gives
    ''' three pieces, and one less is two.
    ''' </summary>
    <Fact>
    Public Sub AnErrorIsListedLoggedAndShownAndTheRunStillFinishes()
        Using run As New Harness()
            run.Draw("NOWHERE")
            run.Draw("NOWHERE")
            Assert.Equal(2, run.Log().Split({"Start: "}, StringSplitOptions.None).Length - 1)
            ' The third listed line is expected to be the first run's connection error.
            Assert.StartsWith("Error = Cannot connect to the site server NOWHERE", run.ListLines(2))
            Assert.Contains("Error = Cannot connect to the site server NOWHERE", run.Log())
            ' The first run's two boxes are skipped. The second run must still show its error box
            ' followed by PROCESS COMPLETED, so a failure does not stop the run from finishing.
            Assert.Equal({"SMSMap 1.5.3|Error = Cannot connect to the site server NOWHERE, it does not answer", "SMSMap 1.5.3|PROCESS COMPLETED"}, run.Boxes.Skip(2))
            Assert.StartsWith("Finished", run.ListLines.Last())
            ' A failed connection leaves no drawing.
            Assert.Null(run.Drawing())
        End Using
    End Sub

    ''' <summary>
    ''' The shell sleeps and then writes a file. The file can only exist when the call returns if
    ''' the call waited for the process to end.
    ''' </summary>
    <Fact>
    Public Sub ShellAndWaitReturnsOnlyWhenTheProgramHasEnded()
        Using run As New Harness()
            run.Open().ShellAndWait("/bin/sh", "-c ""sleep 1; echo done > waited.txt""", run.Folder)
            Assert.True(File.Exists(Path.Combine(run.Folder, "waited.txt")))
        End Using
    End Sub
End Class
