' Draws site system roles onto the active Visio page for one site, as part of the frmConnect form.
' Each method runs only when its role's checkbox is ticked. It queries the SMS provider's system
' resource list by site code and role name, drops one stencil shape per returned server at a
' random spot, labels it, and links it to the site's shape with a dynamic connector. The methods
' share form-level state: connection, vStencil, vApp's active page, vExistingLayers, the reused
' vLayer, vServerShape and vConnector variables, and vFromShape(SiteCount), which must already
' hold the current site's shape. Each method reports its own errors and returns normally, so the
' caller can go on to the next role.
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop.Visio
Imports Microsoft.ConfigurationManagement.ManagementProvider.WqlQueryEngine
Imports Microsoft.ConfigurationManagement.ManagementProvider

Partial Public Class frmConnect
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Draws every Client Access Point found for SiteCode when CheckCAP is ticked. Unlike the BDP,
    ''' SHV and PSP methods, it has no "SMS 2003" check, so it queries every site it is given.
    ''' SiteServer is used only in the log text.
    ''' </summary>
    Private Sub DrawCAP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)


        Dim SMS_SiteResults As Microsoft.ConfigurationManagement.ManagementProvider.IResultObject
        Dim CompType As String
        Dim CompFQDN As String
        Dim CompSiteCode As String
        Dim CompRole As String
        Dim WMIQuery As String
        Dim Result As Microsoft.ConfigurationManagement.ManagementProvider.IResultObject

        ' Any exception, whether from the query, reading a result or a Visio call, stops the loop
        ' for this role; the servers already drawn stay on the page.
        Try

            If CheckCAP.Checked = True Then
                ' Points the shared vLayer at the CAP layer. It is fetched again inside the loop
                ' because drawing a connector leaves vLayer on the Connector layer.
                vLayer = vExistingLayers.ItemU("CAP")

                WMIQuery = vbNullString
                CompType = vbNullString
                CompSiteCode = vbNullString
                CompRole = vbNullString
                CompFQDN = vbNullString

                Trace.WriteLine("   Searching for CAP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for CAP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)

                ' Escapes the site code for the WQL string literal: backslashes are doubled first,
                ' then each single quote gets a backslash, so A'B becomes A\'B. With the two
                ' Replace calls swapped, the added backslash would be doubled to give A\\'B, and
                ' the quote would end the literal.
                WMIQuery = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND RoleName='SMS Client Access Point'"
                ' An empty result simply skips the loop, so nothing is drawn and only the search
                ' line is logged.
                SMS_SiteResults = connection.QueryProcessor.ExecuteQuery(WMIQuery)

                For Each Result In SMS_SiteResults
                    CompType = Result("ResourceType").StringValue.ToString()
                    CompSiteCode = Result("SiteCode").StringValue.ToString()
                    CompFQDN = Result("ServerName").StringValue.ToString()
                    CompRole = Result("RoleName").StringValue.ToString()

                    ' With CheckSeparateComponents ticked, every row is still read but nothing is
                    ' drawn for this role.
                    If CheckSeparateComponents.Checked = True Then
                        ' do nothing here
                    Else
                        ' Rows with an empty ServerName are skipped, so no unlabelled CAP shape is
                        ' dropped.
                        If CompFQDN = vbNullString Then
                            Continue For
                        End If

                        vFlowChartMaster = vStencil.Masters.Item("Client Access Point")
                        ' Int(dblXLocation * Rnd() + 1) yields a whole number from 1 to
                        ' Int(dblXLocation), because Rnd is at least 0 and below 1. With
                        ' dblXLocation = 10 and Rnd = 0.37 this is Int(4.7) = 4, and the largest
                        ' result is Int(10.99…) = 10. Y is computed the same way from
                        ' dblYLocation, so two servers can land on the same spot.
                        vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                        vLayer = vExistingLayers.ItemU("CAP")
                        vLayer.Add(vServerShape, preserveMembers)
                        ' The label is the role abbreviation above the server name in upper case,
                        ' on two lines.
                        vServerShape.Text = "CAP" & System.Environment.NewLine & CompFQDN.ToUpper

                        ' Draw Connector
                        vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                        ' Dropped at the page origin; gluing both ends below moves the connector,
                        ' so the drop point has no lasting effect.
                        vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0.0, 0.0)
                        vBeginCell = vConnector.Cells("BeginX")
                        ' The begin end attaches to the shape held in vFromShape(SiteCount), so
                        ' SiteCount must index this site's shape when the method is called, or the
                        ' line starts at another site.
                        vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                        vEndCell = vConnector.Cells("EndX")
                        vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                        ' Sending the connector to the back keeps the line beneath the site and
                        ' server shapes instead of drawn over them.
                        vConnector.SendToBack()

                        ' From here on, vLayer refers to the Connector layer until the next pass
                        ' fetches the role layer again.
                        vLayer = vExistingLayers.ItemU("Connector")
                        vLayer.Add(vConnector, preserveMembers)
                        Trace.WriteLine("   Added CAP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.Items.Add("   Added CAP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ' Selecting the newest entry keeps the on-screen log scrolled to the
                        ' latest line.
                        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)

                        ' The query and drawing run on the UI thread; DoEvents lets the form
                        ' repaint and handle input between servers.
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Next
            End If


        Catch ex As Exception
            ' The error goes to Trace, the on-screen log and a message box. The full exception
            ' text with stack trace appears only when CheckDebug is ticked.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Draws peer distribution points for the site when CheckBDP is ticked, using the same steps as
    ''' DrawCAP with the BDP master and layer.
    ''' </summary>
    Private Sub DrawBDP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)


        Dim SMS_SiteResults As Microsoft.ConfigurationManagement.ManagementProvider.IResultObject
        Dim CompType As String
        Dim CompFQDN As String
        Dim CompSiteCode As String
        Dim CompRole As String
        Dim WMIQuery As String
        Dim Result As Microsoft.ConfigurationManagement.ManagementProvider.IResultObject

        Try

            WMIQuery = vbNullString
            CompType = vbNullString
            CompSiteCode = vbNullString
            CompRole = vbNullString
            CompFQDN = vbNullString


            If CheckBDP.Checked = True Then
                vLayer = vExistingLayers.ItemU("BDP")

                ' Exit Try leaves the block before any query, so a site whose version string is
                ' exactly "SMS 2003" gets nothing searched, drawn or logged for this role.
                If SiteVersion = "SMS 2003" Then
                    Exit Try
                End If

                Trace.WriteLine("   Searching for BDP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for BDP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)

                ' Matches only distribution point rows with IsPeerDP = '1', so ordinary
                ' distribution points at the site are not drawn. The site code is escaped in the
                ' same order as in DrawCAP.
                WMIQuery = "SELECT * FROM SMS_SystemResourceList WHERE RoleName='SMS Distribution Point' AND SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND IsPeerDP='1'"

                SMS_SiteResults = connection.QueryProcessor.ExecuteQuery(WMIQuery)

                For Each Result In SMS_SiteResults
                    CompType = Result("ResourceType").StringValue.ToString()
                    CompSiteCode = Result("SiteCode").StringValue.ToString()
                    ' Only ServerName affects the drawing; the label and the empty-name check both
                    ' depend on it.
                    CompFQDN = Result("ServerName").StringValue.ToString()


                    If CheckSeparateComponents.Checked = True Then
                        ' do nothing here
                    Else
                        ' An empty server name skips the row, as in DrawCAP.
                        If CompFQDN = vbNullString Then
                            Continue For
                        End If

                        vFlowChartMaster = vStencil.Masters.Item("Branch Distribution Point")
                        vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                        ' Fetched again because the previous pass left vLayer on the Connector
                        ' layer.
                        vLayer = vExistingLayers.ItemU("BDP")
                        vLayer.Add(vServerShape, preserveMembers)
                        vServerShape.Text = "BDP" & System.Environment.NewLine & CompFQDN.ToUpper

                        ' Draw Connector
                        vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                        vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0.0, 0.0)
                        vBeginCell = vConnector.Cells("BeginX")
                        ' Glued to the site shape at vFromShape(SiteCount), so this method has the
                        ' same precondition on SiteCount as DrawCAP.
                        vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                        vEndCell = vConnector.Cells("EndX")
                        vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                        vConnector.SendToBack()

                        vLayer = vExistingLayers.ItemU("Connector")
                        vLayer.Add(vConnector, preserveMembers)
                        Trace.WriteLine("   Added BDP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.Items.Add("   Added BDP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)

                        ' Keeps the form responsive while many peer distribution points are drawn.
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Next
            End If

        Catch ex As Exception
            ' Reported the same way as in DrawCAP; an error here ends only the BDP pass for this
            ' site.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Draws System Health Validator servers when CheckSHV is ticked, skipping sites reported as
    ''' "SMS 2003", with the same drawing steps as DrawCAP.
    ''' </summary>
    Private Sub DrawSHV(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)


        Dim SMS_SiteResults As Microsoft.ConfigurationManagement.ManagementProvider.IResultObject
        Dim CompType As String
        Dim CompFQDN As String
        Dim CompSiteCode As String
        Dim CompRole As String
        Dim WMIQuery As String
        Dim Result As Microsoft.ConfigurationManagement.ManagementProvider.IResultObject

        Try

            WMIQuery = vbNullString
            CompType = vbNullString
            CompSiteCode = vbNullString
            CompRole = vbNullString
            CompFQDN = vbNullString

            If CheckSHV.Checked = True Then
                vLayer = vExistingLayers.ItemU("SHV")
                ' This check runs after the SHV layer is fetched, so a missing SHV layer raises an
                ' error even for an "SMS 2003" site.
                If SiteVersion = "SMS 2003" Then
                    Exit Try
                End If

                Trace.WriteLine("   Searching for SHV : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for SHV : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)

                ' Selects rows whose RoleName is the System Health Validator role at this site,
                ' with the site code escaped as in DrawCAP.
                WMIQuery = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND RoleName='SMS System Health Validator'"

                SMS_SiteResults = connection.QueryProcessor.ExecuteQuery(WMIQuery)

                For Each Result In SMS_SiteResults
                    CompType = Result("ResourceType").StringValue.ToString()
                    CompSiteCode = Result("SiteCode").StringValue.ToString()
                    CompFQDN = Result("ServerName").StringValue.ToString()
                    CompRole = Result("RoleName").StringValue.ToString()


                    If CheckSeparateComponents.Checked = True Then
                        ' do nothing here
                    Else
                        ' Rows without a server name are skipped, so every drawn SHV shape carries
                        ' a name.
                        If CompFQDN = vbNullString Then
                            Continue For
                        End If

                        vFlowChartMaster = vStencil.Masters.Item("System Health Validator")
                        vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                        ' Reset from the Connector layer left by the previous pass.
                        vLayer = vExistingLayers.ItemU("SHV")
                        vLayer.Add(vServerShape, preserveMembers)
                        vServerShape.Text = "SHV" & System.Environment.NewLine & CompFQDN.ToUpper

                        ' Draw Connector
                        vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                        vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0.0, 0.0)
                        vBeginCell = vConnector.Cells("BeginX")
                        ' Starts at the current site's shape; a wrong SiteCount would link the
                        ' validator to another site.
                        vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                        vEndCell = vConnector.Cells("EndX")
                        vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                        vConnector.SendToBack()

                        vLayer = vExistingLayers.ItemU("Connector")
                        vLayer.Add(vConnector, preserveMembers)
                        Trace.WriteLine("   Added SHV to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.Items.Add("   Added SHV to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)

                        System.Windows.Forms.Application.DoEvents()
                    End If
                Next
            End If


        Catch ex As Exception
            ' An error ends only the SHV pass; the shapes already dropped stay on the page.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Draws PXE Service Point servers when CheckPSP is ticked, skipping "SMS 2003" sites. The
    ''' shapes go on the PSP layer and are labelled "PSP", although the search log line says "PXE".
    ''' </summary>
    Private Sub DrawPSP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)


        Dim SMS_SiteResults As Microsoft.ConfigurationManagement.ManagementProvider.IResultObject
        Dim CompType As String
        Dim CompFQDN As String
        Dim CompSiteCode As String
        Dim CompRole As String
        Dim WMIQuery As String
        Dim Result As Microsoft.ConfigurationManagement.ManagementProvider.IResultObject

        Try

            WMIQuery = vbNullString
            CompType = vbNullString
            CompSiteCode = vbNullString
            CompRole = vbNullString
            CompFQDN = vbNullString

            If CheckPSP.Checked = True Then
                ' The PSP layer is fetched before the version check, so a missing layer raises an
                ' error even for sites that are then skipped.
                vLayer = vExistingLayers.ItemU("PSP")

                If SiteVersion = "SMS 2003" Then
                    Exit Try
                End If

                Trace.WriteLine("   Searching for PXE : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for PXE : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)

                ' Matches rows with the PXE Service Point role at this site; the escaping order is
                ' the same as in DrawCAP.
                WMIQuery = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND RoleName='SMS PXE Service Point'"
                SMS_SiteResults = connection.QueryProcessor.ExecuteQuery(WMIQuery)

                For Each Result In SMS_SiteResults
                    CompType = Result("ResourceType").StringValue.ToString()
                    CompSiteCode = Result("SiteCode").StringValue.ToString()
                    CompFQDN = Result("ServerName").StringValue.ToString()
                    CompRole = Result("RoleName").StringValue.ToString()

                    If CheckSeparateComponents.Checked = True Then
                        ' do nothing here
                    Else
                        ' Skips rows with no server name, so every dropped PSP shape carries a
                        ' label.
                        If CompFQDN = vbNullString Then
                            Continue For
                        End If

                        vFlowChartMaster = vStencil.Masters.Item("PXE Service Point")
                        ' Random whole-number position from 1 to Int(dblXLocation) and 1 to
                        ' Int(dblYLocation), as in DrawCAP.
                        vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                        vLayer = vExistingLayers.ItemU("PSP")
                        vLayer.Add(vServerShape, preserveMembers)
                        vServerShape.Text = "PSP" & System.Environment.NewLine & CompFQDN.ToUpper

                        ' Draw Connector
                        vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                        vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0.0, 0.0)
                        vBeginCell = vConnector.Cells("BeginX")
                        ' Links to the site shape at vFromShape(SiteCount), which must belong to
                        ' this site.
                        vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                        vEndCell = vConnector.Cells("EndX")
                        vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                        vConnector.SendToBack()

                        vLayer = vExistingLayers.ItemU("Connector")
                        vLayer.Add(vConnector, preserveMembers)
                        Trace.WriteLine("   Added PSP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.Items.Add("   Added PSP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)

                        ' Gives the UI a chance to repaint after each PXE server is drawn.
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Next
            End If


        Catch ex As Exception
            ' Reported like the other roles; the method then returns, and any later rows in the
            ' result are not drawn.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try


    End Sub

End Class
