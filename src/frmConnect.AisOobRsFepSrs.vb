' Draws one site's role servers onto the active Visio page, with one method per role. Each method
' runs only when its checkbox is ticked and queries the management connection for that role at the
' given site code. For each server found it drops a labelled shape at a random spot and glues a
' connector from the site's shape to it. All four methods share form-level state: the connection,
' stencil, page, layer collection, the current layer in vLayer, and vFromShape(SiteCount), which
' must already hold the shape of the site being processed. A failure ends only the method it
' occurs in, after it is logged and shown.
Imports System.Management
Imports Microsoft.Office.Interop.Visio
Imports Microsoft.ConfigurationManagement.ManagementProvider
Imports Microsoft.ConfigurationManagement.ManagementProvider.WqlQueryEngine
Imports Microsoft.Win32

Partial Public Class frmConnect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one shape per server holding the AI update service point role for SiteCode; SiteServer
    ''' appears only in the log lines.
    ''' </summary>
    Private Sub DrawAIS(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            If CheckAIS.Checked = True Then
                ' This runs before the version check, so vLayer is moved to the AIS layer even
                ' when nothing is drawn.
                vLayer = vExistingLayers.ItemU("AIS")

                Dim query As String
                query = Nothing
                Dim ResourceType As String = Nothing
                Dim SiteCodeCheck As String = Nothing
                Dim ServerName As String = Nothing
                Dim RoleName As String = Nothing

                ' Exit Try leaves without error, so a site reporting this version string gets no
                ' query and no log lines.
                If SiteVersion = "SMS 2003" Then Exit Try
                'Retrieve the resources of interest.
                Trace.WriteLine("   Searching for AIS : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for AIS : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ' Backslashes are doubled before quotes are escaped, so the backslash added for a
                ' quote is not doubled again. A site code A'B becomes A\'B; the reverse order
                ' would give A\\'B, which closes the WQL string early.
                query = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND RoleName='AI Update Service Point'"
                Dim queryResults As IResultObject = connection.QueryProcessor.ExecuteQuery(query)
                ' Each row is one server holding the role; an empty result draws nothing and
                ' leaves vLayer on the AIS layer.
                For Each resource As IResultObject In queryResults
                    ResourceType = resource("ResourceType").StringValue.ToString   'ResourceType
                    SiteCodeCheck = resource("SiteCode").StringValue.ToString 'SiteCode
                    ServerName = resource("ServerName").StringValue.ToString 'ServerName
                    RoleName = resource("RoleName").StringValue.ToString 'RoleName

                    ' With the separate-components option ticked, the query still runs and is
                    ' logged, but no shape is drawn for any row.
                    If CheckSeparateComponents.Checked = True Then Continue For
                    ' VB compares a string with Nothing as if it were empty, so a missing name and
                    ' an empty name are both skipped.
                    If ServerName = Nothing Then Continue For

                    ' Rnd returns a value in [0,1), so each coordinate is a whole number at least
                    ' 1 and below the bound plus one. For example, dblXLocation 10 and Rnd 0.73
                    ' give Int(8.3) = 8. Positions are not checked against earlier shapes, so
                    ' shapes can overlap.
                    vFlowChartMaster = vStencil.Masters.Item("AIS Point")
                    'create the flowchart shape
                    vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))

                    vLayer = vExistingLayers.ItemU("AIS")
                    ' The second argument of Layer.Add decides whether subshapes keep their
                    ' existing layer memberships.
                    vLayer.Add(vServerShape, preserveMembers)
                    vServerShape.Text = "AIS" & System.Environment.NewLine & ServerName.ToUpper()

                    'Draw the Connector.
                    vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                    ' The connector is dropped at the origin and takes its position only from the
                    ' two glues below. If vFromShape(SiteCount) is not set, the glue fails and the
                    ' catch ends the method.
                    vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                    vBeginCell = vConnector.Cells("BeginX")
                    ' BeginX goes to the site shape's center and EndX to the new server's, so the
                    ' line runs from site to role server and stays attached when either shape
                    ' moves.
                    vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                    vEndCell = vConnector.Cells("EndX")
                    vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                    ' Sending the connector back keeps it from drawing over the shapes it joins.
                    vConnector.SendToBack()
                    ' From here on, vLayer refers to the Connector layer until the next server
                    ' sets it back to AIS.
                    vLayer = vExistingLayers.ItemU("Connector")
                    vLayer.Add(vConnector, preserveMembers)

                    Trace.WriteLine("   Added AIS to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                    ListBox1.Items.Add("   Added AIS to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                    ' Selecting the newest entry scrolls the list so the latest progress line
                    ' stays in view.
                    ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                    ' DoEvents lets the form repaint between shapes during a long loop, but it
                    ' also lets other queued UI events run in the middle of this method.
                    System.Windows.Forms.Application.DoEvents()
                Next resource
            End If
        Catch ex As System.Exception
            ' The catch covers the whole method, so one failing row stops the remaining rows of
            ' this role for this site. Nothing is rethrown, so the caller carries on normally.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            ' The full exception text, including the stack trace, is shown only in debug mode; the
            ' short message box above always appears.
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as DrawAIS, for servers holding the AMT service point role, drawn with
    ''' the OOB Point master on the OOB layer.
    ''' </summary>
    Private Sub DrawOOB(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            If CheckOOB.Checked = True Then
                vLayer = vExistingLayers.ItemU("OOB")

                Dim query As String
                query = Nothing
                Dim ResourceType As String = Nothing
                Dim SiteCodeCheck As String = Nothing
                Dim ServerName As String = Nothing
                Dim RoleName As String = Nothing

                If SiteVersion = "SMS 2003" Then Exit Try
                'Retrieve the resources of interest.
                Trace.WriteLine("   Searching for OOB : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for OOB : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ' Only the role name in the filter differs from the AIS query; the site code is
                ' escaped the same way.
                query = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND RoleName='SMS AMT Service Point'"
                Dim queryResults As IResultObject = connection.QueryProcessor.ExecuteQuery(query)
                For Each resource As IResultObject In queryResults
                    ResourceType = resource("ResourceType").StringValue.ToString   'ResourceType
                    SiteCodeCheck = resource("SiteCode").StringValue.ToString 'SiteCode
                    ServerName = resource("ServerName").StringValue.ToString 'ServerName
                    RoleName = resource("RoleName").StringValue.ToString 'RoleName

                    If CheckSeparateComponents.Checked = True Then Continue For
                    ' Skips both a Nothing and an empty server name, since VB string comparison
                    ' treats them alike.
                    If ServerName = Nothing Then Continue For

                    vFlowChartMaster = vStencil.Masters.Item("OOB Point")
                    'create the flowchart shape
                    vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))

                    ' This matters from the second row on: the connector step below leaves vLayer
                    ' on the Connector layer, and without this reassignment later OOB shapes would
                    ' be filed there.
                    vLayer = vExistingLayers.ItemU("OOB")
                    vLayer.Add(vServerShape, preserveMembers)
                    vServerShape.Text = "OOB" & System.Environment.NewLine & ServerName.ToUpper()

                    'Draw the Connector.
                    vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                    vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                    vBeginCell = vConnector.Cells("BeginX")
                    vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                    vEndCell = vConnector.Cells("EndX")
                    vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                    vConnector.SendToBack()
                    vLayer = vExistingLayers.ItemU("Connector")
                    ' The connector is filed on the shared Connector layer, apart from the role
                    ' shapes.
                    vLayer.Add(vConnector, preserveMembers)

                    Trace.WriteLine("   Added OOB to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                    ListBox1.Items.Add("   Added OOB to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                    ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                    System.Windows.Forms.Application.DoEvents()
                Next resource
            End If
        Catch ex As System.Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Follows the same flow for the SRS reporting point role, using the RS Point master and the RS
    ''' layer.
    ''' </summary>
    Private Sub DrawRS(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            If CheckRS.Checked = True Then
                vLayer = vExistingLayers.ItemU("RS")

                Dim query As String
                query = Nothing
                Dim ResourceType As String = Nothing
                Dim SiteCodeCheck As String = Nothing
                Dim ServerName As String = Nothing
                Dim RoleName As String = Nothing

                If SiteVersion = "SMS 2003" Then Exit Try
                'Retrieve the resources of interest.
                Trace.WriteLine("   Searching for RS : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for RS : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                query = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND RoleName='SMS SRS Reporting Point'"
                Dim queryResults As IResultObject = connection.QueryProcessor.ExecuteQuery(query)
                For Each resource As IResultObject In queryResults
                    ResourceType = resource("ResourceType").StringValue.ToString   'ResourceType
                    SiteCodeCheck = resource("SiteCode").StringValue.ToString 'SiteCode
                    ServerName = resource("ServerName").StringValue.ToString 'ServerName
                    RoleName = resource("RoleName").StringValue.ToString 'RoleName

                    If CheckSeparateComponents.Checked = True Then Continue For
                    If ServerName = Nothing Then Continue For

                    vFlowChartMaster = vStencil.Masters.Item("RS Point")
                    'create the flowchart shape
                    vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                    ' This reassignment is what keeps each RS shape off the Connector layer once
                    ' the loop's first connector has been drawn.
                    vLayer = vExistingLayers.ItemU("RS")
                    vLayer.Add(vServerShape, preserveMembers)
                    vServerShape.Text = "RS" & System.Environment.NewLine & ServerName.ToUpper()

                    'Draw the Connector.
                    vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                    vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                    vBeginCell = vConnector.Cells("BeginX")
                    vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                    vEndCell = vConnector.Cells("EndX")
                    vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                    vConnector.SendToBack()
                    vLayer = vExistingLayers.ItemU("Connector")
                    vLayer.Add(vConnector, preserveMembers)

                    Trace.WriteLine("   Added RS to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                    ListBox1.Items.Add("   Added RS to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                    ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                    System.Windows.Forms.Application.DoEvents()
                Next resource
            End If
        Catch ex As System.Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Differs from the other three: it reads the server name from a site configuration item
    ''' instead of the resource list, and it draws at most one shape per call.
    ''' </summary>
    Private Sub DrawFEPSRS(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            If CheckFEPSRS.Checked = True Then
                ' vLayer is not reassigned before the shape is added below, so the shape joins the
                ' FEPSRS layer chosen here.
                vLayer = vExistingLayers.ItemU("FEPSRS")

                Dim result As IResultObject = Nothing
                Dim FepSrsServer As String = Nothing

                If SiteVersion = "SMS 2003" Then Exit Try
                'Retrieve the resources of interest.
                Trace.WriteLine("   Searching for FEPSRS : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for FEPSRS : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ' Looks up the site's SMS_SCI_Configuration item named SmsMapInformation; its
                ' embedded property FepSrsServer, when present, carries the server name in Value1.
                result = connection.QueryProcessor.ExecuteQuery("SELECT * FROM SMS_SCI_Configuration WHERE ItemName = 'SmsMapInformation' AND SiteCode = '" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "'")
                ' If several rows carry the property, the last one read wins; rows without it
                ' leave the earlier value in place.
                For Each resource As IResultObject In result
                    If resource.EmbeddedProperties.ContainsKey("FepSrsServer") = True Then
                        FepSrsServer = resource.EmbeddedProperties("FepSrsServer").Item("Value1").StringValue
                    End If
                Next resource

                ' Is Nothing means no row carried the property; the later = Nothing test also
                ' catches an empty name.
                If FepSrsServer Is Nothing Then Exit Try
                ' Unlike the loop methods, this check ends the method outright, after the query
                ' has already run and been logged.
                If CheckSeparateComponents.Checked = True Then Exit Try
                If FepSrsServer = Nothing Then Exit Try

                vFlowChartMaster = vStencil.Masters.Item("FEPSRS Point")
                'create the flowchart shape
                vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))

                ' Only one server shape is placed, so the connector step below cannot misfile a
                ' later shape.
                vLayer.Add(vServerShape, preserveMembers)
                vServerShape.Text = "FEPSRS" & System.Environment.NewLine & FepSrsServer.ToUpper

                'Draw the Connector.
                vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                vBeginCell = vConnector.Cells("BeginX")
                vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                vEndCell = vConnector.Cells("EndX")
                vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                vConnector.SendToBack()
                vLayer = vExistingLayers.ItemU("Connector")
                vLayer.Add(vConnector, preserveMembers)

                ' SetSelected is not called here, so the list does not scroll to this entry.
                Trace.WriteLine("   Added FEPSRS to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Added FEPSRS to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                System.Windows.Forms.Application.DoEvents()
            End If
        Catch ex As System.Exception
            ' As in the other methods, the error is logged, shown and swallowed, so the caller
            ' continues with the next step.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
End Class
