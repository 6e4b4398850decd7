Namespace Symeren
Public Class frmLimit
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim strEx As String

        ' Each filled field appends a clause starting with " and", to follow a condition in the
        ' owner's query.
        strEx = ""

        If txtLimitSku.Text <> "" Then

            ' Doubling single quotes keeps typed text inside the LIKE pattern.
            strEx = strEx & " and goods.SKU LIKE '%" & Replace(txtLimitSku.Text, "'", "''") & "%'"
        End If

        If txtLimitTitle.Text <> "" Then

            strEx = strEx & " and goods.Title LIKE '%" & Replace(txtLimitTitle.Text, "'", "''") & "%'"
        End If

        If txtLimitComment.Text <> "" Then

            strEx = strEx & " and [goods.Item-note] LIKE '%" & Replace(txtLimitComment.Text, "'", "''") & "%'"
        End If

        ' A picked item wins over typed text; CInt throws on non-numeric input.
        If cmbMonth.SelectedItem <> "" Then

            ' Choosing 3 keeps rows exhibited before midnight three months ago, with the date in
            ' the current culture's short format.
            strEx = strEx & " and ExhibitDate < #" & Now.AddMonths(CInt(cmbMonth.SelectedItem) * -1).ToShortDateString & " 00:00:00#"
        ElseIf cmbMonth.Text <> "" Then

            strEx = strEx & " and ExhibitDate < #" & Now.AddMonths(CInt(cmbMonth.Text) * -1).ToShortDateString & " 00:00:00#"
        End If

        If cmbMonthUnder.SelectedItem <> "" Then

            ' With > this sets a lower bound, so both boxes together give a range.
            strEx = strEx & " and ExhibitDate > #" & Now.AddMonths(CInt(cmbMonthUnder.SelectedItem) * -1).ToShortDateString & " 00:00:00#"
        ElseIf cmbMonthUnder.Text <> "" Then

            strEx = strEx & " and ExhibitDate > #" & Now.AddMonths(CInt(cmbMonthUnder.Text) * -1).ToShortDateString & " 00:00:00#"
        End If

        If cmbFba.SelectedItem = "自己発送" Then

            strEx = strEx & " and goods.Media = ''"
            ' 1 self-shipped, 2 FBA, 0 either.
            frmPriceChgMWS.LimitFullfillmentType = 1
        ElseIf cmbFba.SelectedItem = "FBA" Then

            strEx = strEx & " and goods.Media = 'FBA'"
            frmPriceChgMWS.LimitFullfillmentType = 2
        Else

            frmPriceChgMWS.LimitFullfillmentType = 0
        End If

        ' Owner must be a frmPriceChgMWS or this cast throws.
        CType(Owner, frmPriceChgMWS).strLimit = strEx

        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without setting strLimit on the owner.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
End Namespace
