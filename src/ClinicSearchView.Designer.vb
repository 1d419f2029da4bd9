Imports TALMEBEX.CodeController.Interface
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClinicSearchView
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form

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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblClinicID = New System.Windows.Forms.Label()
        Me.lblLocalAgencyID = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.extBase = New TALMEBEX.Infrastructure.Control.WICExtender()
        Me.lblClinicName = New System.Windows.Forms.Label()
        Me.txtClinicIDMain = New System.Windows.Forms.TextBox()
        Me.txtClinicNameMain = New System.Windows.Forms.TextBox()
        Me.lblVendorContact = New System.Windows.Forms.Label()
        Me.cboStatusMain = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.grdSearchResults = New TALMEBEX.Infrastructure.Control.WICDataGridView()
        Me.ClinicName = New System.Windows.Forms.DataGridViewLinkColumn()
        Me.ClinicID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LocalAgencyID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClinicGuid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BindingSource_Clinic = New System.Windows.Forms.BindingSource(Me.components)
        Me.cboLocalAgencyID = New System.Windows.Forms.ComboBox()
        Me.BindingSource_Status = New System.Windows.Forms.BindingSource(Me.components)
        Me.BindingSource_LocalAgency = New System.Windows.Forms.BindingSource(Me.components)
        Me.hpHelp = New System.Windows.Forms.HelpProvider()
        CType(Me.grdSearchResults, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_Clinic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_Status, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource_LocalAgency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'extBase
        '
        Me.extBase.SetRequired(Me.lblmodifiedDate, False)
        Me.extBase.SetRequired(Me.lblModifiedUser, False)
        Me.extBase.SetCanBeNegative(Me.txtFocus, False)
        Me.extBase.SetIntegerLength(Me.txtFocus, CType(0, Byte))
        Me.extBase.SetValueType(Me.txtFocus, TALMEBEX.Infrastructure.Control.AcceptedType.Text)
        '
        'lblClinicID
        '
        Me.lblClinicID.AutoSize = True
        Me.lblClinicID.Location = New System.Drawing.Point(45, 47)
        Me.lblClinicID.Name = "lblClinicID"
        Me.extBase.SetRequired(Me.lblClinicID, False)
        Me.lblClinicID.Size = New System.Drawing.Size(45, 13)
        Me.lblClinicID.TabIndex = 2
        Me.lblClinicID.Text = "Clinic ID"
        '
        'lblLocalAgencyID
        '
        Me.lblLocalAgencyID.AutoSize = True
        Me.lblLocalAgencyID.Location = New System.Drawing.Point(534, 78)
        Me.lblLocalAgencyID.Name = "lblLocalAgencyID"
        Me.extBase.SetRequired(Me.lblLocalAgencyID, False)
        Me.lblLocalAgencyID.Size = New System.Drawing.Size(73, 13)
        Me.lblLocalAgencyID.TabIndex = 3
        Me.lblLocalAgencyID.Text = "Local Agency "
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(565, 47)
        Me.lblStatus.Name = "lblStatus"
        Me.extBase.SetRequired(Me.lblStatus, False)
        Me.lblStatus.Size = New System.Drawing.Size(38, 13)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "Status"
        '
        'lblClinicName
        '
        Me.lblClinicName.AutoSize = True
        Me.lblClinicName.Location = New System.Drawing.Point(29, 79)
        Me.lblClinicName.Name = "lblClinicName"
        Me.extBase.SetRequired(Me.lblClinicName, False)
        Me.lblClinicName.Size = New System.Drawing.Size(61, 13)
        Me.lblClinicName.TabIndex = 5
        Me.lblClinicName.Text = "Clinic Name"
        '
        'txtClinicIDMain
        '
        Me.extBase.SetCanBeNegative(Me.txtClinicIDMain, False)
        Me.extBase.SetIntegerLength(Me.txtClinicIDMain, CType(5, Byte))
        Me.txtClinicIDMain.Location = New System.Drawing.Point(89, 44)
        Me.txtClinicIDMain.MaxLength = 5
        Me.txtClinicIDMain.Name = "txtClinicIDMain"
        Me.txtClinicIDMain.Size = New System.Drawing.Size(63, 20)
        Me.txtClinicIDMain.TabIndex = 1
        Me.extBase.SetValueType(Me.txtClinicIDMain, TALMEBEX.Infrastructure.Control.AcceptedType.Numeric)
        '
        'txtClinicNameMain
        '
        Me.extBase.SetCanBeNegative(Me.txtClinicNameMain, False)
        Me.extBase.SetIntegerLength(Me.txtClinicNameMain, CType(0, Byte))
        Me.txtClinicNameMain.Location = New System.Drawing.Point(89, 76)
        Me.txtClinicNameMain.MaxLength = 50
        Me.txtClinicNameMain.Name = "txtClinicNameMain"
        Me.txtClinicNameMain.Size = New System.Drawing.Size(324, 20)
        Me.txtClinicNameMain.TabIndex = 3
        Me.extBase.SetValueType(Me.txtClinicNameMain, TALMEBEX.Infrastructure.Control.AcceptedType.Text)
        '
        'lblVendorContact
        '
        Me.lblVendorContact.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.lblVendorContact.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVendorContact.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblVendorContact.Location = New System.Drawing.Point(12, 152)
        Me.lblVendorContact.Name = "lblVendorContact"
        Me.extBase.SetRequired(Me.lblVendorContact, False)
        Me.lblVendorContact.Size = New System.Drawing.Size(760, 20)
        Me.lblVendorContact.TabIndex = 405
        Me.lblVendorContact.Text = "Search Results"
        Me.lblVendorContact.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboStatusMain
        '
        Me.cboStatusMain.AllowNull = False
        Me.cboStatusMain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStatusMain.FormattingEnabled = True
        Me.cboStatusMain.Location = New System.Drawing.Point(602, 44)
        Me.cboStatusMain.MyActiveList = Nothing
        Me.cboStatusMain.MyList = Nothing
        Me.cboStatusMain.Name = "cboStatusMain"
        Me.cboStatusMain.ReadOnly = False
        Me.cboStatusMain.Size = New System.Drawing.Size(169, 21)
        Me.cboStatusMain.TabIndex = 2
        Me.cboStatusMain.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Text
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(696, 101)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnSearch.TabIndex = 5
        Me.btnSearch.Text = "&Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'grdSearchResults
        '
        Me.grdSearchResults.AddRowButton = Nothing
        Me.grdSearchResults.AllowUserToAddRows = False
        Me.grdSearchResults.AllowUserToDeleteRows = False
        Me.grdSearchResults.AllowUserToResizeColumns = False
        Me.grdSearchResults.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.CadetBlue
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.WhiteSmoke
        Me.grdSearchResults.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdSearchResults.AutoGenerateColumns = False
        Me.grdSearchResults.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdSearchResults.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdSearchResults.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdSearchResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSearchResults.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ClinicName, Me.ClinicID, Me.LocalAgencyID, Me.Status, Me.ClinicGuid})
        Me.grdSearchResults.DataSource = Me.BindingSource_Clinic
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.CadetBlue
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdSearchResults.DefaultCellStyle = DataGridViewCellStyle5
        Me.grdSearchResults.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdSearchResults.EnableHeadersVisualStyles = False
        Me.grdSearchResults.GridColor = System.Drawing.SystemColors.Control
        Me.grdSearchResults.Location = New System.Drawing.Point(12, 170)
        Me.grdSearchResults.MultiSelect = False
        Me.grdSearchResults.Name = "grdSearchResults"
        Me.grdSearchResults.ReadOnly = True
        Me.grdSearchResults.RemoveRowButton = Nothing
        Me.grdSearchResults.RowEditing = -1
        Me.grdSearchResults.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdSearchResults.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.grdSearchResults.RowHeadersWidth = 21
        Me.grdSearchResults.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.CadetBlue
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.WhiteSmoke
        Me.grdSearchResults.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.grdSearchResults.RowValid = True
        Me.grdSearchResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdSearchResults.Size = New System.Drawing.Size(760, 312)
        Me.grdSearchResults.TabIndex = 6
        '
        'ClinicName
        '
        Me.ClinicName.DataPropertyName = "Name"
        Me.ClinicName.Frozen = True
        Me.ClinicName.HeaderText = "Clinic Name"
        Me.ClinicName.MinimumWidth = 200
        Me.ClinicName.Name = "ClinicName"
        Me.ClinicName.ReadOnly = True
        Me.ClinicName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ClinicName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ClinicName.Width = 400
        '
        'ClinicID
        '
        Me.ClinicID.DataPropertyName = "FFClinicID"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ClinicID.DefaultCellStyle = DataGridViewCellStyle3
        Me.ClinicID.HeaderText = "Clinic ID"
        Me.ClinicID.Name = "ClinicID"
        Me.ClinicID.ReadOnly = True
        Me.ClinicID.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ClinicID.Width = 120
        '
        'LocalAgencyID
        '
        Me.LocalAgencyID.DataPropertyName = "FFLocalAgencyID"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.LocalAgencyID.DefaultCellStyle = DataGridViewCellStyle7
        Me.LocalAgencyID.HeaderText = "LA ID"
        Me.LocalAgencyID.Name = "LocalAgencyID"
        Me.LocalAgencyID.ReadOnly = True
        Me.LocalAgencyID.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Status
        '
        Me.Status.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Status.DataPropertyName = "StatusName"
        Me.Status.HeaderText = "Status"
        Me.Status.MinimumWidth = 50
        Me.Status.Name = "Status"
        Me.Status.ReadOnly = True
        Me.Status.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'ClinicGuid
        '
        Me.ClinicGuid.DataPropertyName = "ID"
        Me.ClinicGuid.HeaderText = ""
        Me.ClinicGuid.Name = "ClinicGuid"
        Me.ClinicGuid.ReadOnly = True
        Me.ClinicGuid.Visible = False
        '
        'cboLocalAgencyID
        '
        Me.cboLocalAgencyID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocalAgencyID.FormattingEnabled = True
        Me.cboLocalAgencyID.Location = New System.Drawing.Point(602, 74)
        Me.cboLocalAgencyID.Name = "cboLocalAgencyID"
        Me.cboLocalAgencyID.Size = New System.Drawing.Size(169, 21)
        Me.cboLocalAgencyID.TabIndex = 4
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'ClinicSearchView
        '
        Me.AcceptButton = Me.btnSearch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.lblVendorContact)
        Me.Controls.Add(Me.cboLocalAgencyID)
        Me.Controls.Add(Me.grdSearchResults)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.cboStatusMain)
        Me.Controls.Add(Me.txtClinicNameMain)
        Me.Controls.Add(Me.txtClinicIDMain)
        Me.Controls.Add(Me.lblClinicName)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblLocalAgencyID)
        Me.Controls.Add(Me.lblClinicID)
        Me.HeaderText = "Search Clinics"
        Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/System_Wide_Panels/Search_Clinics_Panel.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ClinicSearchView"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.lblClinicID, 0)
        Me.Controls.SetChildIndex(Me.lblLocalAgencyID, 0)
        Me.Controls.SetChildIndex(Me.lblStatus, 0)
        Me.Controls.SetChildIndex(Me.lblClinicName, 0)
        Me.Controls.SetChildIndex(Me.txtClinicIDMain, 0)
        Me.Controls.SetChildIndex(Me.txtClinicNameMain, 0)
        Me.Controls.SetChildIndex(Me.cboStatusMain, 0)
        Me.Controls.SetChildIndex(Me.btnSearch, 0)
        Me.Controls.SetChildIndex(Me.grdSearchResults, 0)
        Me.Controls.SetChildIndex(Me.cboLocalAgencyID, 0)
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        Me.Controls.SetChildIndex(Me.lblVendorContact, 0)
        CType(Me.grdSearchResults, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_Clinic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_Status, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource_LocalAgency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblClinicID As System.Windows.Forms.Label
    Friend WithEvents lblLocalAgencyID As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblClinicName As System.Windows.Forms.Label
    Friend WithEvents txtClinicIDMain As System.Windows.Forms.TextBox
    Friend WithEvents txtClinicNameMain As System.Windows.Forms.TextBox
    Friend WithEvents cboStatusMain As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents grdSearchResults As TALMEBEX.Infrastructure.Control.WICDataGridView
    Friend WithEvents extBase As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents BindingSource_Clinic As System.Windows.Forms.BindingSource
    Friend WithEvents BindingSource_Status As System.Windows.Forms.BindingSource
    Friend WithEvents cboLocalAgencyID As System.Windows.Forms.ComboBox
    Friend WithEvents BindingSource_LocalAgency As System.Windows.Forms.BindingSource
    Friend WithEvents llbl As System.Windows.Forms.DataGridViewLinkColumn
    Friend WithEvents txtClinicID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtLAID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblVendorContact As System.Windows.Forms.Label
  Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
  Friend WithEvents ClinicName As System.Windows.Forms.DataGridViewLinkColumn
  Friend WithEvents ClinicID As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents LocalAgencyID As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Status As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents ClinicGuid As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
