' Draws Forefront Endpoint Protection (FEP) server shapes into a Visio diagram of a site
' hierarchy, re-lays out the finished page, runs external programs and counts a site's clients.
' DrawFEPDW and DrawFEPRC query the site's SMS_SCI_Configuration "SmsMapInformation" item and,
' when a server name is found, drop a shape and glue a connector from it to vFromShape(SiteCount).
' They rely on form-level state that must already be set: the WQL connection, vApp, vStencil,
' vExistingLayers and the current site's shape. Every method catches its own exceptions and
' reports them to the trace, ListBox1 and a message box, with the full exception also shown when
' CheckDebug is ticked.
Imports System.Management
Imports Microsoft.ConfigurationManagement.ManagementProvider
Imports Microsoft.ConfigurationManagement.ManagementProvider.WqlQueryEngine
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio

Partial Public Class frmConnect
    Inherits System.Windows.Forms.Form

    Private Sub DrawFEPDW(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            ' Nothing is drawn unless the option is ticked. vLayer is set to the FEPDW layer
            ' before any early return, so the shared field changes even when no shape is added.
            If CheckFEPDW.Checked = True Then
                vLayer = vExistingLayers.ItemU("FEPDW")

                Dim resultObject As IResultObject = Nothing
                Dim FepDwServer As String = Nothing
                ' A Return inside the Try leaves the whole Sub, so sites reporting this version
                ' string are skipped without querying.
                If SiteVersion = "SMS 2003" Then Return

                Trace.WriteLine("   Searching for FEPDW : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for FEPDW : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ' Backslashes and single quotes are escaped so the site code stays inside the WQL
                ' string literal. For example, O'X becomes O\'X.
                resultObject = connection.QueryProcessor.ExecuteQuery("SELECT * FROM SMS_SCI_Configuration WHERE ItemName = 'SmsMapInformation' AND SiteCode = '" & SiteCode.Replace("\", "\\").Replace("'", "\'") & "'")
                ' If several rows carry the key, the value from the last row read is the one kept.
                For Each resource As IResultObject In resultObject
                    If resource.EmbeddedProperties.ContainsKey("FepDataWarehouseSqlServer") Then
                        FepDwServer = resource.EmbeddedProperties("FepDataWarehouseSqlServer")("Value1").StringValue
                    End If
                Next
                ' In Visual Basic, comparing a String with "= Nothing" is also true for an empty
                ' string. Between this test and the one below, both a missing value and an empty
                ' value stop the drawing. The separate-components option also suppresses the shape
                ' here.
                If Not FepDwServer Is Nothing Then
                    If CheckSeparateComponents.Checked = True Then Return
                    If FepDwServer = Nothing Then Return
                    'Add FEPDW server
                    vFlowChartMaster = vStencil.Masters("FEPDW Point")
                    ' Rnd() is in [0, 1), so each coordinate is an integer from 1 to the location
                    ' bound. For example, with dblXLocation = 10 and Rnd() = 0.37, Int(4.7) gives
                    ' 4.
                    vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                    ' vLayer still points at the FEPDW layer here. It is switched to the Connector
                    ' layer only after the shape is placed.
                    vLayer.Add(vServerShape, preserveMembers)
                    vServerShape.Text = "FEPDW" & Environment.NewLine & FepDwServer.ToUpper

                    'Add Connectors to each
                    vConnectorMaster = vStencil.Masters("Dynamic Connector")
                    vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                    vBeginCell = vConnector.Cells("BeginX")
                    ' Gluing both ends to the shapes' AlignCenter cells makes the connector follow
                    ' the shapes when a later layout moves them. vFromShape(SiteCount) must
                    ' already hold the current site's shape.
                    vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                    vEndCell = vConnector.Cells("EndX")
                    vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                    ' Sending the connector to the back keeps the line beneath the shapes it
                    ' joins.
                    vConnector.SendToBack()
                    ' The shared vLayer is left pointing at the Connector layer after this call.
                    ' The next Draw call resets it at its start.
                    vLayer = vExistingLayers.ItemU("Connector")
                    vLayer.Add(vConnector, preserveMembers)

                    Trace.WriteLine("   Added FEPDW to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                    ListBox1.Items.Add("   Added FEPDW to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                    ' Lets the form repaint so the new ListBox1 entries appear during a long
                    ' drawing run.
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as DrawFEPDW, but it reads the FepReportComponent property and uses the FEPRC
    ''' option, layer and master.
    ''' </summary>
    Private Sub DrawFEPRC(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            If CheckFEPRC.Checked = True Then
                vLayer = vExistingLayers.ItemU("FEPRC")

                Dim resultObject As IResultObject = Nothing
                Dim FepRcServer As String = Nothing
                If SiteVersion = "SMS 2003" Then Return

                Trace.WriteLine("   Searching for FEPRC : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for FEPRC : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                resultObject = connection.QueryProcessor.ExecuteQuery("SELECT * FROM SMS_SCI_Configuration WHERE ItemName = 'SmsMapInformation' AND SiteCode = '" & SiteCode.Replace("\", "\\").Replace("'", "\'") & "'")
                For Each resource As IResultObject In resultObject
                    If resource.EmbeddedProperties.ContainsKey("FepReportComponent") Then
                        FepRcServer = resource.EmbeddedProperties("FepReportComponent")("Value1").StringValue
                    End If
                Next
                If Not FepRcServer Is Nothing Then
                    If CheckSeparateComponents.Checked = True Then Return
                    If FepRcServer = Nothing Then Return
                    'Add FEPRC server
                    vFlowChartMaster = vStencil.Masters("FEPRC Point")
                    vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                    vLayer.Add(vServerShape, preserveMembers)
                    vServerShape.Text = "FEPRC" & Environment.NewLine & FepRcServer.ToUpper

                    'Add Connectors to each
                    vConnectorMaster = vStencil.Masters("Dynamic Connector")
                    vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                    vBeginCell = vConnector.Cells("BeginX")
                    vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                    vEndCell = vConnector.Cells("EndX")
                    vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                    vConnector.SendToBack()
                    vLayer = vExistingLayers.ItemU("Connector")
                    vLayer.Add(vConnector, preserveMembers)

                    Trace.WriteLine("   Added FEPRC to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                    ListBox1.Items.Add("   Added FEPRC to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks the calling thread, with no timeout, until the started program exits. If it is called
    ''' from the form, the UI stays frozen until then. Close releases the Process object's
    ''' resources.
    ''' </summary>
    Public Sub ShellAndWait(ByVal FileName As String, ByVal Arguments As String, ByVal WorkingDirectory As String)
        Try
            Dim p As New Process
            p.StartInfo.FileName = FileName
            p.StartInfo.Arguments = Arguments
            p.StartInfo.WorkingDirectory = WorkingDirectory
            p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            p.Start()
            p.WaitForExit()
            p.Close()
        Catch ex As Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Applies one row of layout settings to the first page, lays it out, and grows the page by an
    ''' inch in each dimension. It then centres the drawing and drops a background shape.
    ''' </summary>
    Private Sub Regroup()
        Try
            'Need to change the page layout and setup
            vPage = vDoc.Pages.Item(1)
            ' Each row of layoutArray holds four values for the current layoutIndex, applied to the
            ' page layout and routing settings in this order.
            SetPageLayoutAndRouting(vPage, 8, layoutArray(layoutIndex, 0))
            SetPageLayoutAndRouting(vPage, 10, layoutArray(layoutIndex, 1))
            SetPageLayoutAndRouting(vPage, 9, layoutArray(layoutIndex, 2))
            ' Only the last row of layoutArray sends its fourth value under setting 1. Every other
            ' row uses setting 29.
            If layoutIndex = layoutArray.GetLength(0) - 1 Then
                SetPageLayoutAndRouting(vPage, 1, layoutArray(layoutIndex, 3))
            Else
                SetPageLayoutAndRouting(vPage, 29, layoutArray(layoutIndex, 3))
            End If

            'Force the layout 
            vDoc.Pages.Item(1).Layout()
            vDoc.Pages.Item(1).ResizeToFitContents()

            visCell = vDoc.Pages.Item(1).PageSheet.Cells("PageHeight")
            ' Sizes are read and written in inches through the "in" unit argument.
            dHeight = visCell.Result("in")
            visCell = vDoc.Pages.Item(1).PageSheet.Cells("PageWidth")
            dWidth = visCell.Result("in")

            ' Adding one inch and then centring gives about half an inch of margin on each side.
            ' For example, a 10 × 7.5 in page becomes 11 × 8.5 in.
            dHeight = dHeight + 1
            dWidth = dWidth + 1
            vDoc.Pages.Item(1).PageSheet.Cells("PageHeight").Result("in") = dHeight
            vDoc.Pages.Item(1).PageSheet.Cells("PageWidth").Result("in") = dWidth

            vDoc.Pages.Item(1).CenterDrawing()

            ' The background shape is dropped after resizing, at the page origin, on the active
            ' page, which is assumed to be the page just laid out.
            vFlowChartMaster = vStencil.Masters.Item("Background world")
            vApp.ActivePage.Drop(vFlowChartMaster, 0, 0)
        Catch ex As Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Counts SMS_R_System resources that have Client = 1 and are assigned to the site code by
    ''' iterating the query results one by one. The connection parameter shadows the form's own
    ''' connection field. If the query throws, the function returns the Integer default of 0 after
    ''' reporting the error.
    ''' </summary>
    Private Function GetUserCount(ByVal connection As WqlConnectionManager, ByVal SiteCode As String) As Integer
        Try
            Dim UserCount As Integer = 0
            Dim componentResultObject As IResultObject
            Dim componentQuery As String = Nothing
            Dim componentObject As IResultObject
            ' The site code is escaped the same way as in the Draw methods before it is embedded
            ' in the WQL literal.
            componentQuery = "select SMS_R_System.Name, SMS_R_System.SMSAssignedSites, SMS_R_System.ResourceId, SMS_R_System.ResourceType, SMS_R_System.NetbiosName from SMS_R_System where SMS_R_System.Client = 1" & " and SMS_R_System.SMSAssignedSites = '" & SiteCode.Replace("\", "\\").Replace("'", "\'") & "'"
            componentResultObject = connection.QueryProcessor.ExecuteQuery(componentQuery)
            For Each componentObject In componentResultObject
                UserCount = UserCount + 1
            Next
            ' Assigning to the function name sets the return value. No results gives 0.
            GetUserCount = UserCount
        Catch ex As Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function


End Class
