' Lets the user pick an element type from the current variant's system elements, one of that
' type's default parameter names, a new value and a variant-only flag, and hands them back through
' the ByRef arguments. The return string is empty on OK, "Cancel" on cancel, or the exception text
' on failure.
Imports WaBiLa_cr
Public Class Form_ModifyParameter
    Public Function ModifyParameter(ByRef Elemtyp As String, ByRef ParameterName As String, ByRef NeuerWert As Double, ByRef OnlyVariante As Boolean) As String
        Try

            Dim elementtypen As String() = (From cv In clsSystem.CurrentVariante.SystemelementeListe Select cv.ElementTyp Distinct).ToArray
            cmb_Element.DataSource = elementtypen

            ' On cancel the ByRef arguments keep the caller's values.
            If Me.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Return "Cancel"
            Elemtyp = Me.cmb_Element.Text
            ParameterName = Me.cmbParameter.Text
            OnlyVariante = chbOnlyVariante.Checked
            ' The numeric control's Decimal value is implicitly converted to Double.
            NeuerWert = numWert.Value
            Return ""

        Catch ex As Exception
            Return ex.ToString()
        End Try
    End Function

    Private Sub cmb_Element_ChangeCommitted(sender As Object, e As EventArgs) Handles cmb_Element.ChangeCommitted
        Dim elementTyp As String = cmb_Element.Text
        ' For a type in neither list, the parameter combo keeps whatever names it showed before.
        If Not Definitionen.Anlagen.Contains(elementTyp) And Not Definitionen.Flaechentypen.Contains(elementTyp) Then Exit Sub

        Dim Parameters = clsSystemelement.ParameterGetDefault(elementTyp)
        Dim ParameterNames As String() = (From par In Parameters Select par.Name Distinct).ToArray
        cmbParameter.DataSource = ParameterNames
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
