Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports SolidEdgeFramework_PBU
Imports Xunit

Public Class DialogTests

    <Fact>
    Public Sub Opening_lists_each_draft_and_each_model_without_draft()
        Using S As New Sample
            ' Only Pin.dft is written into the CachePath folder before the dialog opens, and only
            ' its expected row ends in " green".
            File.WriteAllText(Path.Combine(S.Tc.CachePath, "Pin.dft"), "cache")
            S.RunCommand(Sub(d)
                             ' Rows are sorted ordinally before the comparison, so only their
                             ' content is tested, not their display order; Shaft.par has two rows,
                             ' one for each of its drafts.
                             Assert.Equal({"A-1/A||Top.asm||", "A-2/A||Sub.asm||",
                                           "P-1/A|Bauteil|Shaft.par|Shaft2|Shaft2.dft", "P-1/A|Bauteil|Shaft.par|Shaft|Shaft.dft",
                                           "P-2/A|Kaufteil|Plate.par|Plate|Plate.dft", "P-3/A||Pin.par|Pin|Pin.dft green"},
                                          Sample.Rows(d).OrderBy(Function(r) r, StringComparer.Ordinal))
                             Assert.Equal("Teamcenter ON", d.StatusInfo.Text)
                             Assert.True(d.cmdOpenDft.Enabled And d.cmdLoadDft.Enabled)
                         End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Opening_without_Teamcenter_login_or_model_gives_no_rows_and_in_place_no_buttons()
        Dim Seen As New List(Of String)
        ' Each run records the status text, the row count and whether either button is enabled.
        Dim Record As Action(Of ModelsAndDrafts) = Sub(d) Seen.Add(d.StatusInfo.Text & "|" & d.ListView1.Items.Count & "|" & (d.cmdOpenDft.Enabled Or d.cmdLoadDft.Enabled))
        Using S As New Sample
            S.Tc.TeamCenterMode = False
            S.RunCommand(Record)
            S.Tc.TeamCenterMode = True
            Dim CachePath As String = S.Tc.CachePath
            ' An empty cache path gives the status "nicht angemeldet" rather than "Teamcenter
            ' OFF".
            S.Tc.CachePath = ""
            S.RunCommand(Record)
            S.Tc.CachePath = CachePath
            ' With a draft as the active document, Teamcenter is on but the list stays empty.
            S.App.ActiveDocument = New DraftDocument(CachePath & "\Shaft.dft")
            S.RunCommand(Record)
            S.App.ActiveDocument = S.Top
            ' In place activation still lists all six rows but leaves both buttons disabled.
            S.Top.InPlaceActivated = True
            S.RunCommand(Record)
        End Using
        Assert.Equal({"Teamcenter OFF|0|False", "nicht angemeldet|0|False", "Teamcenter ON|0|False", "Teamcenter ON|6|False"}, Seen)
    End Sub

    <Fact>
    Public Sub A_header_click_sorts_by_its_column_descending_and_the_next_ascending()
        ' OnColumnClick is protected on ListView, so it is called by reflection to raise
        ' ColumnClick as a real header click would.
        Dim ClickHeader As MethodInfo = GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Column 2 holds each row's model file name, read in display order.
        Dim Models = Function(d As ModelsAndDrafts) d.ListView1.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(2).Text)
        Using S As New Sample
            S.RunCommand(Sub(d)
                             ClickHeader.Invoke(d.ListView1, {New ColumnClickEventArgs(2)})
                             Assert.Equal({"Top.asm", "Sub.asm", "Shaft.par", "Shaft.par", "Plate.par", "Pin.par"}, Models(d))
                             ClickHeader.Invoke(d.ListView1, {New ColumnClickEventArgs(2)})
                             Assert.Equal({"Pin.par", "Plate.par", "Shaft.par", "Shaft.par", "Sub.asm", "Top.asm"}, Models(d))
                         End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub The_context_menu_selects_all_those_with_a_draft_none_or_the_others()
        ' Column 4 holds the draft file, so each checked row without a draft shows up as an empty
        ' string.
        Dim Checked = Function(d As ModelsAndDrafts) d.ListView1.Items.Cast(Of ListViewItem).Where(Function(r) r.Checked).Select(Function(r) r.SubItems(4).Text).OrderBy(Function(f) f)
        Using S As New Sample
            S.RunCommand(Sub(d)
                             d.ListMenuAllOn.PerformClick()
                             Assert.Equal({"", "", "Pin.dft", "Plate.dft", "Shaft.dft", "Shaft2.dft"}, Checked(d))
                             d.ListMenuAllOff.PerformClick()
                             Assert.Empty(Checked(d))
                             ' Checking Top.asm first means the expected result shows AllDftOn
                             ' also unchecking a row that has no draft.
                             Sample.Check(d, "Top.asm")
                             d.ListMenuAllDftOn.PerformClick()
                             Assert.Equal({"Pin.dft", "Plate.dft", "Shaft.dft", "Shaft2.dft"}, Checked(d))
                             Sample.Check(d, "Pin.dft")
                             ' The expected five rows require that only Pin.dft is checked before
                             ' the toggle: inverting then checks the two assemblies, Plate, Shaft
                             ' and Shaft2, and unchecks Pin.
                             d.ListMenuToggle.PerformClick()
                             Assert.Equal({"", "", "Plate.dft", "Shaft.dft", "Shaft2.dft"}, Checked(d))
                         End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Loading_checks_out_only_the_checked_drafts_missing_from_the_cache()
        Using S As New Sample
            File.WriteAllText(Path.Combine(S.Tc.CachePath, "Pin.dft"), "cache")
            S.RunCommand(Sub(d)
                             ' Shaft2.dft and Plate.dft stay unchecked, so they must not reach the
                             ' cache.
                             Sample.Check(d, "Shaft.dft", "Pin.dft")
                             d.cmdLoadDft.PerformClick()
                             Assert.Equal({"P-1/A|Bauteil|Shaft.par|Shaft|Shaft.dft green", "P-3/A||Pin.par|Pin|Pin.dft green"},
                                          Sample.Rows(d).Where(Function(r) r.EndsWith("green")))
                         End Sub)
            Assert.True(S.Tc.IsTeamCenterFileCheckedOut(S.Tc.CachePath & "\Shaft.dft"))
            Assert.False(S.InCache("Shaft2.dft") Or S.InCache("Plate.dft"))
            Assert.Equal("cache", File.ReadAllText(Path.Combine(S.Tc.CachePath, "Pin.dft")))
        End Using
    End Sub

    <Fact>
    Public Sub Open_queues_the_checked_drafts_which_the_add_in_opens_after_the_dialog()
        Using S As New Sample
            S.RunCommand(Sub(d)
                             Sample.Check(d, "Plate.dft")
                             d.cmdOpenDft.PerformClick()
                             Assert.True(CType(d.SECmd, DISECommand).Done)
                             ' Open only queues the draft and marks the command done; nothing is
                             ' opened while the dialog is showing.
                             Assert.Empty(S.App.Documents)
                         End Sub)
            S.App.ActiveDocument = S.Top
            S.RunCommand(Sub(d)
                             Sample.Check(d, "Shaft.dft", "Pin.dft")
                             d.cmdOpenDft.PerformClick()
                         End Sub)
            Dim Cache As String = S.Tc.CachePath & "\"
            ' The AddIn clears the queue after each command, so Plate.dft from the first run
            ' appears once, ahead of the second run's drafts.
            Assert.Equal({Cache & "Plate.dft", Cache & "Shaft.dft", Cache & "Pin.dft"}, S.App.Documents.Select(Function(doc) CStr(doc.FullName)))
            Assert.Same(S.App.Documents.Last, S.App.ActiveDocument)
            Assert.True(S.InCache("Shaft.dft") And S.InCache("Pin.dft"))
        End Using
    End Sub

    <Fact>
    Public Sub Show_marked_shows_the_checked_parts_and_hides_the_others_also_in_a_sub_assembly()
        Using S As New Sample
            ' Because the first occurrence is hidden beforehand, the expected True shows it being
            ' made visible, not merely left as it was.
            S.Top.Occurrences(0).Visible = False
            S.RunCommand(Sub(d)
                             Sample.Check(d, "Shaft.par", "Pin.par")
                             d.cmdShowMarked.PerformClick()
                         End Sub)
            Assert.Equal({True, False, True}, S.Top.Occurrences.Select(Function(o) o.Visible))
            ' PlacedDocument creates its SubOccurrences only once, so the visibility set by the
            ' command is still there when it is read here.
            Assert.Equal({True, False}, S.Top.Occurrences(2).SubOccurrences.Select(Function(o) o.Visible))
            Assert.True(S.App.ScreenUpdating)
        End Using
    End Sub

    <Fact>
    Public Sub The_dialog_opens_at_the_place_and_size_it_was_closed_with()
        Using S As New Sample
            ' Two places, so that one stored by an earlier run cannot pass for either.
            For Each Place As Drawing.Rectangle In {New Drawing.Rectangle(120, 80, 600, 400), New Drawing.Rectangle(140, 90, 620, 410)}
                S.RunCommand(Sub(d) d.Bounds = Place)
                ' Zeroing the values held in UserSettings means the second run can only get its
                ' place from what was stored when the first run closed.
                FormLeft = 0
                FormTop = 0
                FormWidth = 0
                FormHeight = 0
                S.RunCommand(Sub(d) Assert.Equal(Place, d.Bounds))
            Next
        End Using
    End Sub

End Class
