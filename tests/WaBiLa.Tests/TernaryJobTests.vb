Imports System.Reflection
Imports WaBiLa_dt

Public Class TernaryJobTests
    <Fact>
    Public Sub HoveringTheDiagramShowsTheReferenceAndEachVariantWithItsShares()
        Dim f = TwoVariants()
        ' The diagram control and its tooltip are private fields of the form and the box, so they
        ' are reached by reflection.
        Dim box As TernaryPictureBox = PrivateField(f, "ternaryBox")
        box.Dock = DockStyle.None
        ' Undocked, the box keeps a fixed 600 × 450 size, so the scan below does not depend on the
        ' form's layout.
        box.Size = New Size(600, 450)
        Dim tip As ToolTip = PrivateField(box, "pointToolTip")
        ' OnMouseMove is protected on Control, so it is invoked by reflection to feed positions in
        ' the box's own coordinates.
        Dim onMove = GetType(Control).GetMethod("OnMouseMove", BindingFlags.Instance Or BindingFlags.NonPublic)

        ' the mouse passes over the whole diagram; each tooltip it meets is noted
        Dim tips As New HashSet(Of String)
        ' With a step of 3 the scan visits 201 × 151 positions; the HashSet keeps each distinct
        ' tooltip text once.
        For x = 0 To box.Width Step 3
            For y = 0 To box.Height Step 3
                onMove.Invoke(box, {New MouseEventArgs(MouseButtons.None, 0, x, y, 0)})
                If tip.GetToolTip(box) <> "" Then tips.Add(tip.GetToolTip(box))
            Next
        Next

        ' Shares are fractions: 0.25 is shown as "25%", with at most two decimals.
        Dim expected = Function(name As String, a As Double, g As Double, v As Double) $"{name}{vbCrLf}Abfluss: {a * 100:0.##}%{vbCrLf}Grundwasserneubildung: {g * 100:0.##}%{vbCrLf}Evapotranspiration: {v * 100:0.##}%"
        Dim u = WABILA_Main_RibbonForm1.project.UnbebauterZustand
        Dim wanted = {expected("Referenz", u.aAbfluss, u.aGWN, u.aVerdunstung)}.Concat(
            WABILA_Main_RibbonForm1.project.VariantenListe.Select(Function(v) expected(v.Label, v.BebauterZustand.aAbfluss, v.BebauterZustand.aGWN, v.BebauterZustand.aVerdunstung)))
        ' Sorted, the two sides must match exactly: every expected text is met, and no other
        ' tooltip appears.
        Assert.Equal(wanted.OrderBy(Function(t) t), tips.OrderBy(Function(t) t))
    End Sub
End Class
