''' <summary>The rules, branches and error paths that the jobs rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' OLD carries the older version string and is expected on the "Primary Site" master with an
    ''' SMS 2003 label. NEW and CEN use the SCCM masters, and only CEN is the main one.
    ''' </summary>
    <Fact>
    Public Sub Sms2003SitesTakeTheirOwnMastersSkipTheNewerRolesAndTheirOwnDistributionPointQuery()
        Dim newerRoles = {"SMS Fallback Status Point", "SMS Software Update Point", "SMS State Migration Point", "SMS System Health Validator",
                          "SMS PXE Service Point", "AI Update Service Point", "SMS AMT Service Point", "SMS SRS Reporting Point"}
        Using run As New Harness()
            Dim data As String = Harness.Site("CEN", 2, "central", "", "4.00.6487.2000") & Harness.Site("OLD", 2, "old", "CEN", "2.50.4160.2000") & Harness.Site("NEW", 2, "new", "CEN", "4.00.6487.2000")
            For Each site In {"OLD", "NEW"}
                ' Both sites get every newer role. NEW is expected to draw all of them and OLD
                ' none of them.
                data &= String.Join("", newerRoles.Select(Function(r) Harness.Role(site, r, site & "role")))
                ' Each site also gets a share-type point and a peer point. For OLD, both are
                ' expected as plain Distribution Points. For NEW, the share is expected to be left
                ' out and the peer drawn as a Branch Distribution Point.
                data &= Harness.Role(site, "SMS Distribution Point", site & "share", resourceType:="Windows NT Share")
                data &= Harness.Role(site, "SMS Distribution Point", site & "peer", "IsPeerDP=""1"" NALPath=""x""")
            Next
            run.Server("CENTRAL", data)
            run.Draw("CENTRAL")
            Assert.Single(run.Shapes("SCCM Primary Main"))
            Assert.EndsWith("\nOLD\nOLD\nSMS 2003""", run.Shapes("Primary Site").Single())
            Assert.Contains("\nNEW\n", run.Shapes("SCCM Primary").Single())
            Dim drawn As String() = run.Drawing()
            Assert.Equal(newerRoles.Length, drawn.Count(Function(line) line.Contains("\nNEWROLE""")))
            Assert.DoesNotContain(drawn, Function(line) line.Contains("\nOLDROLE"""))
            Assert.Equal({"DP\nOLDSHARE", "DP\nOLDPEER"}, run.Shapes("Distribution Point").Select(Function(line) line.Split(""""c)(1)))
            Assert.Equal({"BDP\nNEWPEER"}, run.Shapes("Branch Distribution Point").Select(Function(line) line.Split(""""c)(1)))
        End Using
        ' A hierarchy made only of older sites must use the older masters for its top site and for
        ' its secondary.
        Using run As New Harness()
            run.Server("OLDCENTRAL", Harness.Site("OLD", 2, "old", "", "2.50.4160.2000") & Harness.Site("SEC", 1, "sec", "OLD", "2.50.4160.2000"))
            run.Draw("OLDCENTRAL")
            Assert.Single(run.Shapes("Primary Site Main"))
            Assert.Single(run.Shapes("Secondary Site"))
        End Using
    End Sub

    ''' <summary>
    ''' dp1 is listed twice but should be drawn once. The rows with an empty server name, one for a
    ''' distribution point and one for a management point, should produce no shape.
    ''' </summary>
    <Fact>
    Public Sub ARepeatedDistributionPointIsDrawnOnceAndRowsWithNoServerNameAreSkipped()
        Using run As New Harness()
            run.Server("CENTRAL", Harness.Site("CEN", 2, "central", "", "4.00.6487.2000") &
                       Harness.Role("CEN", "SMS Distribution Point", "dp1") & Harness.Role("CEN", "SMS Distribution Point", "dp1") &
                       Harness.Role("CEN", "SMS Distribution Point", "") & Harness.Role("CEN", "SMS Distribution Point", "dp2") &
                       Harness.Role("CEN", "SMS Management Point", "") & Harness.Role("CEN", "SMS Management Point", "mp1"))
            run.Draw("CENTRAL")
            ' Splitting a drawing line on quotes makes element 1 the shape text.
            Assert.Equal({"DP\nDP1", "DP\nDP2"}, run.Shapes("Distribution Point").Select(Function(line) line.Split(""""c)(1)))
            Assert.Equal({"MP\nMP1"}, run.Shapes("Management Point").Select(Function(line) line.Split(""""c)(1)))
        End Using
    End Sub

    ''' <summary>
    ''' The site code O'K holds a quote. Its management point and its child SEC must both still be
    ''' joined to its shape, so the lookups by site code must handle the quote.
    ''' </summary>
    <Fact>
    Public Sub ASiteCodeHoldingAQuoteFindsItsRolesAndChildren()
        Using run As New Harness()
            run.Server("CENTRAL", Harness.Site("CEN", 2, "central", "", "4.00.6487.2000") & Harness.Site("O'K", 2, "quoted", "CEN", "4.00.6487.2000") &
                       Harness.Site("SEC", 1, "child", "O'K", "4.00.6487.2000") & Harness.Role("O'K", "SMS Management Point", "mpquoted"))
            run.Draw("CENTRAL")
            Dim quoted As String = run.Shapes("SCCM Primary").Single().Split(" "c)(0)
            Assert.Contains(run.Drawing(), Function(line) line.EndsWith("joins " & quoted & " to " & run.Shapes("Management Point").Single().Split(" "c)(0)))
            Assert.Contains(run.Drawing(), Function(line) line.EndsWith("joins " & quoted & " to " & run.Shapes("SCCM Secondary").Single().Split(" "c)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub AMasterMissingFromTheStencilFailsOnlyItsRole()
        ' This harness uses a stencil without the Device Management Point master.
        Using run As New Harness(stencilWithout:="Device Management Point")
            run.Server("CENTRAL", Harness.Site("CEN", 2, "central", "", "4.00.6487.2000") &
                       Harness.Role("CEN", "SMS Device Management Point", "dmp1") & Harness.Role("CEN", "SMS State Migration Point", "smp1"))
            run.Draw("CENTRAL")
            ' The missing master must produce an Error line that names it, while the State
            ' Migration Point is still drawn.
            Assert.Contains(run.ListLines, Function(line) line.StartsWith("Error = ") AndAlso line.Contains("Device Management Point"))
            Assert.Empty(run.Shapes("Device Management Point"))
            Assert.Single(run.Shapes("State Migration Point"))
        End Using
        ' Without "Primary Site", OLD cannot be drawn. Its secondary SEC must be drawn but left
        ' unjoined, while PR2 must still join to shape 1.
        Using run As New Harness(stencilWithout:="Primary Site")
            run.Server("CENTRAL", Harness.Site("CEN", 2, "central", "", "4.00.6487.2000") & Harness.Site("OLD", 2, "old", "CEN", "2.50.4160.2000") &
                       Harness.Site("SEC", 1, "sec", "OLD", "2.50.4160.2000") & Harness.Site("PR2", 2, "primary2", "CEN", "4.00.6487.2000"))
            run.Draw("CENTRAL")
            Dim secondary As String = run.Shapes("Secondary Site").Single().Split(" "c)(0)
            Dim primary As String = run.Shapes("SCCM Primary").Single().Split(" "c)(0)
            Assert.DoesNotContain(run.Drawing(), Function(line) line.EndsWith(" to " & secondary))
            Assert.Contains(run.Drawing(), Function(line) line.EndsWith("joins 1 to " & primary))
        End Using
    End Sub
End Class
