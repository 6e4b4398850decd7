' Edits a product's battery, lithium-cell and hazardous-material details as a round trip through
' the members of frmSyuppin. When the caller has marked the form as opened from frmSyuppin,
' loading copies each stored value into its matching checkbox, combo box or text box. Closing the
' form copies every control's current value back. Both directions use the same field-to-control
' pairs, so the two lists must be kept in step when a field is added.
Namespace Symeren
Public Class frmDangerous
    ''' <summary>
    ''' Must be set before the form is shown, because Load reads it once. With the default empty
    ''' string, Load fills nothing and closing writes nothing back.
    ''' </summary>
    Public WhereFrom As String = ""

    Private Sub frmDangerous_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The comparison is exact and case-sensitive, so "frmsyuppin" would skip the whole
            ' copy.
            If Me.WhereFrom = "frmSyuppin" Then
                Me.ckbBatteries_required.Checked = frmSyuppin.batteries_required
                Me.ckbAre_batteries_included.Checked = frmSyuppin.are_batteries_included
                Me.cmbBattery_cell_composition.Text = frmSyuppin.battery_cell_composition
                Me.cmbBattery_type.Text = frmSyuppin.battery_type
                Me.txtNumber_of_batteries.Text = frmSyuppin.number_of_batteries
                Me.txtBattery_weight.Text = frmSyuppin.battery_weight
                Me.txtNumber_of_lithium_ion_cells.Text = frmSyuppin.number_of_lithium_ion_cells
                Me.txtNumber_of_lithium_metal_cells.Text = frmSyuppin.number_of_lithium_metal_cells
                Me.cmbLithium_battery_packaging.Text = frmSyuppin.lithium_battery_packaging
                Me.txtLithium_battery_energy_content.Text = frmSyuppin.lithium_battery_energy_content
                Me.txtLithium_battery_weight.Text = frmSyuppin.lithium_battery_weight
                Me.cmbSupplier_declared_dg_hz_regulation.Text = frmSyuppin.supplier_declared_dg_hz_regulation
                Me.txtHazmat_united_nations_regulatory_id.Text = frmSyuppin.hazmat_united_nations_regulatory_id
                Me.txtSafety_data_sheet_url.Text = frmSyuppin.safety_data_sheet_url
                Me.txtItem_weight.Text = frmSyuppin.item_weight
                Me.txtItem_volume.Text = frmSyuppin.item_volume
                Me.txtFlash_point.Text = frmSyuppin.flash_point
                Me.cmbGhs_classification_class.Text = frmSyuppin.ghs_classification_class
                Me.txtItem_weight_unit_of_measure.Text = frmSyuppin.item_weight_unit_of_measure
                Me.txtItem_volume_unit_of_measure.Text = frmSyuppin.item_volume_unit_of_measure
                Me.txtLithium_battery_energy_content_unit_of_measure.Text = frmSyuppin.lithium_battery_energy_content_unit_of_measure
                Me.txtLithium_battery_weight_unit_of_measure.Text = frmSyuppin.lithium_battery_weight_unit_of_measure
                Me.txtBattery_weight_unit_of_measure.Text = frmSyuppin.battery_weight_unit_of_measure
            End If
        Catch ex As Exception
            ' Steps run in order, so if one assignment throws, the controls above it keep their
            ' copied values and the rest stay as designed. The form still opens after the error is
            ' logged.
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, so this button also saves every edit back. It is not a discard
    ''' action.
    ''' </summary>
    Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close of this form, whether from the Quit button or the window's own close
    ''' box. Edits are therefore written back without any confirmation step. The Cancel flag on the
    ''' event arguments is never set, so the close always proceeds.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If Me.WhereFrom = "frmSyuppin" Then
                frmSyuppin.batteries_required = Me.ckbBatteries_required.Checked
                frmSyuppin.are_batteries_included = Me.ckbAre_batteries_included.Checked
                frmSyuppin.battery_cell_composition = Me.cmbBattery_cell_composition.Text
                frmSyuppin.battery_type = Me.cmbBattery_type.Text
                ' Text boxes and combo boxes hand back their raw text. Empty or non-numeric input
                ' for counts, weights and volumes reaches frmSyuppin here without any check.
                frmSyuppin.number_of_batteries = Me.txtNumber_of_batteries.Text
                frmSyuppin.battery_weight = Me.txtBattery_weight.Text
                frmSyuppin.number_of_lithium_ion_cells = Me.txtNumber_of_lithium_ion_cells.Text
                frmSyuppin.number_of_lithium_metal_cells = Me.txtNumber_of_lithium_metal_cells.Text
                frmSyuppin.lithium_battery_packaging = Me.cmbLithium_battery_packaging.Text
                frmSyuppin.lithium_battery_energy_content = Me.txtLithium_battery_energy_content.Text
                frmSyuppin.lithium_battery_weight = Me.txtLithium_battery_weight.Text
                frmSyuppin.supplier_declared_dg_hz_regulation = Me.cmbSupplier_declared_dg_hz_regulation.Text
                frmSyuppin.hazmat_united_nations_regulatory_id = Me.txtHazmat_united_nations_regulatory_id.Text
                frmSyuppin.safety_data_sheet_url = Me.txtSafety_data_sheet_url.Text
                frmSyuppin.item_weight = Me.txtItem_weight.Text
                frmSyuppin.item_volume = Me.txtItem_volume.Text
                frmSyuppin.flash_point = Me.txtFlash_point.Text
                frmSyuppin.ghs_classification_class = Me.cmbGhs_classification_class.Text
                frmSyuppin.item_weight_unit_of_measure = Me.txtItem_weight_unit_of_measure.Text
                frmSyuppin.item_volume_unit_of_measure = Me.txtItem_volume_unit_of_measure.Text
                frmSyuppin.lithium_battery_energy_content_unit_of_measure = Me.txtLithium_battery_energy_content_unit_of_measure.Text
                frmSyuppin.lithium_battery_weight_unit_of_measure = Me.txtLithium_battery_weight_unit_of_measure.Text
                frmSyuppin.battery_weight_unit_of_measure = Me.txtBattery_weight_unit_of_measure.Text
            End If
        Catch ex As Exception
            ' An exception here stops the write-back partway, so fields after the failing one keep
            ' their earlier values in frmSyuppin. The form still closes after the error is logged.
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

End Class
End Namespace
