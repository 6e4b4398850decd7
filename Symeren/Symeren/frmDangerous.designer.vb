Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDangerous
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDangerous))
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtBattery_weight_unit_of_measure = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtLithium_battery_weight_unit_of_measure = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtSafety_data_sheet_url = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtLithium_battery_energy_content_unit_of_measure = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtItem_volume_unit_of_measure = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtItem_weight_unit_of_measure = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtFlash_point = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtItem_volume = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtItem_weight = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtHazmat_united_nations_regulatory_id = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtLithium_battery_weight = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtLithium_battery_energy_content = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtNumber_of_lithium_metal_cells = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtNumber_of_lithium_ion_cells = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtBattery_weight = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtNumber_of_batteries = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ckbAre_batteries_included = New System.Windows.Forms.CheckBox()
        Me.ckbBatteries_required = New System.Windows.Forms.CheckBox()
        Me.cmbBattery_cell_composition = New System.Windows.Forms.ComboBox()
        Me.cmbGhs_classification_class = New System.Windows.Forms.ComboBox()
        Me.cmbSupplier_declared_dg_hz_regulation = New System.Windows.Forms.ComboBox()
        Me.cmbLithium_battery_packaging = New System.Windows.Forms.ComboBox()
        Me.cmbBattery_type = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label22.Location = New System.Drawing.Point(133, 18)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(501, 16)
        Me.Label22.TabIndex = 91
        Me.Label22.Text = "FBAへ出品する場合は、必要に応じて危険物関連項目の申告をしてください。"
        '
        'btnQuit
        '
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.Location = New System.Drawing.Point(697, 440)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(75, 30)
        Me.btnQuit.TabIndex = 90
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label21.Location = New System.Drawing.Point(413, 380)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(130, 16)
        Me.Label21.TabIndex = 89
        Me.Label21.Text = "電池の重量の単位"
        '
        'txtBattery_weight_unit_of_measure
        '
        Me.txtBattery_weight_unit_of_measure.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBattery_weight_unit_of_measure.Location = New System.Drawing.Point(672, 376)
        Me.txtBattery_weight_unit_of_measure.Name = "txtBattery_weight_unit_of_measure"
        Me.txtBattery_weight_unit_of_measure.Size = New System.Drawing.Size(100, 23)
        Me.txtBattery_weight_unit_of_measure.TabIndex = 88
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.Location = New System.Drawing.Point(413, 352)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(177, 16)
        Me.Label20.TabIndex = 87
        Me.Label20.Text = "リチウム電池の重量の単位"
        '
        'txtLithium_battery_weight_unit_of_measure
        '
        Me.txtLithium_battery_weight_unit_of_measure.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLithium_battery_weight_unit_of_measure.Location = New System.Drawing.Point(672, 348)
        Me.txtLithium_battery_weight_unit_of_measure.Name = "txtLithium_battery_weight_unit_of_measure"
        Me.txtLithium_battery_weight_unit_of_measure.Size = New System.Drawing.Size(100, 23)
        Me.txtLithium_battery_weight_unit_of_measure.TabIndex = 86
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.Location = New System.Drawing.Point(11, 408)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(196, 16)
        Me.Label19.TabIndex = 85
        Me.Label19.Text = "安全データシート(SDS)のURL"
        '
        'txtSafety_data_sheet_url
        '
        Me.txtSafety_data_sheet_url.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSafety_data_sheet_url.Location = New System.Drawing.Point(297, 407)
        Me.txtSafety_data_sheet_url.Name = "txtSafety_data_sheet_url"
        Me.txtSafety_data_sheet_url.Size = New System.Drawing.Size(475, 23)
        Me.txtSafety_data_sheet_url.TabIndex = 84
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.Location = New System.Drawing.Point(413, 324)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(225, 16)
        Me.Label18.TabIndex = 83
        Me.Label18.Text = "リチウム電池のエネルギー量の単位"
        '
        'txtLithium_battery_energy_content_unit_of_measure
        '
        Me.txtLithium_battery_energy_content_unit_of_measure.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLithium_battery_energy_content_unit_of_measure.Location = New System.Drawing.Point(672, 320)
        Me.txtLithium_battery_energy_content_unit_of_measure.Name = "txtLithium_battery_energy_content_unit_of_measure"
        Me.txtLithium_battery_energy_content_unit_of_measure.Size = New System.Drawing.Size(100, 23)
        Me.txtLithium_battery_energy_content_unit_of_measure.TabIndex = 82
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.Location = New System.Drawing.Point(413, 296)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(130, 16)
        Me.Label17.TabIndex = 81
        Me.Label17.Text = "商品の容量の単位"
        '
        'txtItem_volume_unit_of_measure
        '
        Me.txtItem_volume_unit_of_measure.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtItem_volume_unit_of_measure.Location = New System.Drawing.Point(672, 292)
        Me.txtItem_volume_unit_of_measure.Name = "txtItem_volume_unit_of_measure"
        Me.txtItem_volume_unit_of_measure.Size = New System.Drawing.Size(100, 23)
        Me.txtItem_volume_unit_of_measure.TabIndex = 80
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(413, 268)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(130, 16)
        Me.Label16.TabIndex = 79
        Me.Label16.Text = "商品の重量の単位"
        '
        'txtItem_weight_unit_of_measure
        '
        Me.txtItem_weight_unit_of_measure.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtItem_weight_unit_of_measure.Location = New System.Drawing.Point(672, 264)
        Me.txtItem_weight_unit_of_measure.Name = "txtItem_weight_unit_of_measure"
        Me.txtItem_weight_unit_of_measure.Size = New System.Drawing.Size(100, 23)
        Me.txtItem_weight_unit_of_measure.TabIndex = 78
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(413, 240)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(93, 16)
        Me.Label15.TabIndex = 77
        Me.Label15.Text = "危険物ラベル"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(413, 212)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(93, 16)
        Me.Label14.TabIndex = 75
        Me.Label14.Text = "引火点(°C)"
        '
        'txtFlash_point
        '
        Me.txtFlash_point.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFlash_point.Location = New System.Drawing.Point(672, 208)
        Me.txtFlash_point.Name = "txtFlash_point"
        Me.txtFlash_point.Size = New System.Drawing.Size(100, 23)
        Me.txtFlash_point.TabIndex = 74
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(413, 184)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(85, 16)
        Me.Label13.TabIndex = 73
        Me.Label13.Text = "商品の体積"
        '
        'txtItem_volume
        '
        Me.txtItem_volume.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtItem_volume.Location = New System.Drawing.Point(672, 180)
        Me.txtItem_volume.Name = "txtItem_volume"
        Me.txtItem_volume.Size = New System.Drawing.Size(100, 23)
        Me.txtItem_volume.TabIndex = 72
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(413, 156)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(85, 16)
        Me.Label12.TabIndex = 71
        Me.Label12.Text = "商品の重量"
        '
        'txtItem_weight
        '
        Me.txtItem_weight.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtItem_weight.Location = New System.Drawing.Point(672, 152)
        Me.txtItem_weight.Name = "txtItem_weight"
        Me.txtItem_weight.Size = New System.Drawing.Size(100, 23)
        Me.txtItem_weight.TabIndex = 70
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(413, 128)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(102, 16)
        Me.Label11.TabIndex = 69
        Me.Label11.Text = "国連(UN)番号"
        '
        'txtHazmat_united_nations_regulatory_id
        '
        Me.txtHazmat_united_nations_regulatory_id.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHazmat_united_nations_regulatory_id.Location = New System.Drawing.Point(672, 124)
        Me.txtHazmat_united_nations_regulatory_id.Name = "txtHazmat_united_nations_regulatory_id"
        Me.txtHazmat_united_nations_regulatory_id.Size = New System.Drawing.Size(100, 23)
        Me.txtHazmat_united_nations_regulatory_id.TabIndex = 68
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(11, 380)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(133, 16)
        Me.Label10.TabIndex = 67
        Me.Label10.Text = "危険物該当の該否"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(11, 352)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(119, 16)
        Me.Label9.TabIndex = 65
        Me.Label9.Text = "リチウム電池重量"
        '
        'txtLithium_battery_weight
        '
        Me.txtLithium_battery_weight.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLithium_battery_weight.Location = New System.Drawing.Point(307, 349)
        Me.txtLithium_battery_weight.Name = "txtLithium_battery_weight"
        Me.txtLithium_battery_weight.Size = New System.Drawing.Size(100, 23)
        Me.txtLithium_battery_weight.TabIndex = 64
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(11, 324)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(167, 16)
        Me.Label8.TabIndex = 63
        Me.Label8.Text = "リチウム電池エネルギー量"
        '
        'txtLithium_battery_energy_content
        '
        Me.txtLithium_battery_energy_content.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLithium_battery_energy_content.Location = New System.Drawing.Point(307, 321)
        Me.txtLithium_battery_energy_content.Name = "txtLithium_battery_energy_content"
        Me.txtLithium_battery_energy_content.Size = New System.Drawing.Size(100, 23)
        Me.txtLithium_battery_energy_content.TabIndex = 62
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(11, 296)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(164, 16)
        Me.Label7.TabIndex = 61
        Me.Label7.Text = "リチウム電池の梱包状態"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(11, 268)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(142, 16)
        Me.Label6.TabIndex = 59
        Me.Label6.Text = "リチウム金属のセル数"
        '
        'txtNumber_of_lithium_metal_cells
        '
        Me.txtNumber_of_lithium_metal_cells.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumber_of_lithium_metal_cells.Location = New System.Drawing.Point(307, 265)
        Me.txtNumber_of_lithium_metal_cells.Name = "txtNumber_of_lithium_metal_cells"
        Me.txtNumber_of_lithium_metal_cells.Size = New System.Drawing.Size(100, 23)
        Me.txtNumber_of_lithium_metal_cells.TabIndex = 58
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(11, 240)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(146, 16)
        Me.Label5.TabIndex = 57
        Me.Label5.Text = "リチウムイオンのセル数"
        '
        'txtNumber_of_lithium_ion_cells
        '
        Me.txtNumber_of_lithium_ion_cells.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumber_of_lithium_ion_cells.Location = New System.Drawing.Point(307, 237)
        Me.txtNumber_of_lithium_ion_cells.Name = "txtNumber_of_lithium_ion_cells"
        Me.txtNumber_of_lithium_ion_cells.Size = New System.Drawing.Size(100, 23)
        Me.txtNumber_of_lithium_ion_cells.TabIndex = 56
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(11, 212)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(131, 16)
        Me.Label4.TabIndex = 55
        Me.Label4.Text = "電池の重量(グラム)"
        '
        'txtBattery_weight
        '
        Me.txtBattery_weight.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBattery_weight.Location = New System.Drawing.Point(307, 209)
        Me.txtBattery_weight.Name = "txtBattery_weight"
        Me.txtBattery_weight.Size = New System.Drawing.Size(100, 23)
        Me.txtBattery_weight.TabIndex = 54
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(11, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(117, 16)
        Me.Label3.TabIndex = 53
        Me.Label3.Text = "付属電池の個数"
        '
        'txtNumber_of_batteries
        '
        Me.txtNumber_of_batteries.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumber_of_batteries.Location = New System.Drawing.Point(307, 181)
        Me.txtNumber_of_batteries.Name = "txtNumber_of_batteries"
        Me.txtNumber_of_batteries.Size = New System.Drawing.Size(100, 23)
        Me.txtNumber_of_batteries.TabIndex = 52
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(11, 156)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 16)
        Me.Label2.TabIndex = 51
        Me.Label2.Text = "電池の規格"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 16)
        Me.Label1.TabIndex = 49
        Me.Label1.Text = "電池の種類"
        '
        'ckbAre_batteries_included
        '
        Me.ckbAre_batteries_included.AutoSize = True
        Me.ckbAre_batteries_included.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbAre_batteries_included.Location = New System.Drawing.Point(12, 86)
        Me.ckbAre_batteries_included.Name = "ckbAre_batteries_included"
        Me.ckbAre_batteries_included.Size = New System.Drawing.Size(136, 20)
        Me.ckbAre_batteries_included.TabIndex = 47
        Me.ckbAre_batteries_included.Text = "電池付属の有無"
        Me.ckbAre_batteries_included.UseVisualStyleBackColor = True
        '
        'ckbBatteries_required
        '
        Me.ckbBatteries_required.AutoSize = True
        Me.ckbBatteries_required.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbBatteries_required.Location = New System.Drawing.Point(12, 62)
        Me.ckbBatteries_required.Name = "ckbBatteries_required"
        Me.ckbBatteries_required.Size = New System.Drawing.Size(104, 20)
        Me.ckbBatteries_required.TabIndex = 46
        Me.ckbBatteries_required.Text = "電池の有無"
        Me.ckbBatteries_required.UseVisualStyleBackColor = True
        '
        'cmbBattery_cell_composition
        '
        Me.cmbBattery_cell_composition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBattery_cell_composition.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbBattery_cell_composition.FormattingEnabled = True
        Me.cmbBattery_cell_composition.Items.AddRange(New Object() {"", "alkaline", "aluminum_oxygen", "lead_acid", "lead_acid_agm", "lead_calcium", "lithium", "lithium_air", "lithium_cobalt", "lithium_ion", "lithium_manganese_dioxide", "lithium_metal", "lithium_nickel_cobalt_aluminum", "lithium_nickel_manganese_cobalt", "lithium_phosphate", "lithium_polymer", "lithium_thionyl_chloride", "lithium_titanate", "manganese", "mercury_oxide", "NiCAD", "nickel_iron", "nickel_oxyhydroxide", "nickel_zinc", "NiMh", "polymer", "sealed_lead_acid", "silver_calcium", "silver_oxide", "silver_zinc", "zinc", "zinc_air", "zinc_carbon", "zinc_chloride", "Unknown"})
        Me.cmbBattery_cell_composition.Location = New System.Drawing.Point(181, 128)
        Me.cmbBattery_cell_composition.Name = "cmbBattery_cell_composition"
        Me.cmbBattery_cell_composition.Size = New System.Drawing.Size(226, 23)
        Me.cmbBattery_cell_composition.TabIndex = 92
        '
        'cmbGhs_classification_class
        '
        Me.cmbGhs_classification_class.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGhs_classification_class.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbGhs_classification_class.FormattingEnabled = True
        Me.cmbGhs_classification_class.Items.AddRange(New Object() {"", "compressed_gas", "Corrosive", "environmentally_damaging", "explosive", "flammable", "health_hazard", "irritant", "oxidizing", "toxic", "amzn_specific_no_label_with_warning"})
        Me.cmbGhs_classification_class.Location = New System.Drawing.Point(512, 238)
        Me.cmbGhs_classification_class.Name = "cmbGhs_classification_class"
        Me.cmbGhs_classification_class.Size = New System.Drawing.Size(260, 23)
        Me.cmbGhs_classification_class.TabIndex = 96
        '
        'cmbSupplier_declared_dg_hz_regulation
        '
        Me.cmbSupplier_declared_dg_hz_regulation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSupplier_declared_dg_hz_regulation.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSupplier_declared_dg_hz_regulation.FormattingEnabled = True
        Me.cmbSupplier_declared_dg_hz_regulation.Items.AddRange(New Object() {"", "Storage", "Transporation", "Waste", "GHS", "Other", "not_applicable", "Unknown"})
        Me.cmbSupplier_declared_dg_hz_regulation.Location = New System.Drawing.Point(274, 376)
        Me.cmbSupplier_declared_dg_hz_regulation.Name = "cmbSupplier_declared_dg_hz_regulation"
        Me.cmbSupplier_declared_dg_hz_regulation.Size = New System.Drawing.Size(133, 23)
        Me.cmbSupplier_declared_dg_hz_regulation.TabIndex = 95
        '
        'cmbLithium_battery_packaging
        '
        Me.cmbLithium_battery_packaging.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLithium_battery_packaging.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbLithium_battery_packaging.FormattingEnabled = True
        Me.cmbLithium_battery_packaging.Items.AddRange(New Object() {"", "lithium_battery_packaging", "batteries_contained_in_equipment", "batteries_only", "batteries_packed_with_equipment"})
        Me.cmbLithium_battery_packaging.Location = New System.Drawing.Point(181, 294)
        Me.cmbLithium_battery_packaging.Name = "cmbLithium_battery_packaging"
        Me.cmbLithium_battery_packaging.Size = New System.Drawing.Size(226, 23)
        Me.cmbLithium_battery_packaging.TabIndex = 94
        '
        'cmbBattery_type
        '
        Me.cmbBattery_type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBattery_type.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbBattery_type.FormattingEnabled = True
        Me.cmbBattery_type.Items.AddRange(New Object() {"", "9V", "12V", "a", "aa", "aaa", "aaaa", "c", "cr123a", "cr2", "cr5", "d", "lithium_ion", "lithium_metal", "lithium_polymer", "lr44", "nonstandard_battery", "p76", "product_specific", "unknown"})
        Me.cmbBattery_type.Location = New System.Drawing.Point(236, 155)
        Me.cmbBattery_type.Name = "cmbBattery_type"
        Me.cmbBattery_type.Size = New System.Drawing.Size(171, 23)
        Me.cmbBattery_type.TabIndex = 93
        '
        'frmDangerous
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 482)
        Me.Controls.Add(Me.cmbGhs_classification_class)
        Me.Controls.Add(Me.cmbSupplier_declared_dg_hz_regulation)
        Me.Controls.Add(Me.cmbLithium_battery_packaging)
        Me.Controls.Add(Me.cmbBattery_type)
        Me.Controls.Add(Me.cmbBattery_cell_composition)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.txtBattery_weight_unit_of_measure)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.txtLithium_battery_weight_unit_of_measure)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.txtSafety_data_sheet_url)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtLithium_battery_energy_content_unit_of_measure)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtItem_volume_unit_of_measure)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.txtItem_weight_unit_of_measure)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtFlash_point)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtItem_volume)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtItem_weight)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtHazmat_united_nations_regulatory_id)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtLithium_battery_weight)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtLithium_battery_energy_content)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtNumber_of_lithium_metal_cells)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtNumber_of_lithium_ion_cells)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtBattery_weight)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtNumber_of_batteries)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ckbAre_batteries_included)
        Me.Controls.Add(Me.ckbBatteries_required)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDangerous"
        Me.Text = "危険物関連項目"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label22 As Label
    Friend WithEvents btnQuit As Button
    Friend WithEvents Label21 As Label
    Friend WithEvents txtBattery_weight_unit_of_measure As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents txtLithium_battery_weight_unit_of_measure As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents txtSafety_data_sheet_url As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents txtLithium_battery_energy_content_unit_of_measure As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents txtItem_volume_unit_of_measure As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents txtItem_weight_unit_of_measure As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents txtFlash_point As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents txtItem_volume As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents txtItem_weight As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents txtHazmat_united_nations_regulatory_id As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents txtLithium_battery_weight As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txtLithium_battery_energy_content As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtNumber_of_lithium_metal_cells As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtNumber_of_lithium_ion_cells As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtBattery_weight As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtNumber_of_batteries As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents ckbAre_batteries_included As CheckBox
    Friend WithEvents ckbBatteries_required As CheckBox
    Friend WithEvents cmbBattery_cell_composition As ComboBox
    Friend WithEvents cmbGhs_classification_class As ComboBox
    Friend WithEvents cmbSupplier_declared_dg_hz_regulation As ComboBox
    Friend WithEvents cmbLithium_battery_packaging As ComboBox
    Friend WithEvents cmbBattery_type As ComboBox
End Class
End Namespace
