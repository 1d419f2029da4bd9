' Drives the clinic search screen: the user enters a clinic number, name, local agency and status,
' and the search button passes them to the presenter's SearchClinics. The presenter is injected
' through the Presenter property, which links it back to this view so it can call BindDataGrid and
' the combo-binding methods through IClinicSearchView. The presenter must be set before the form
' loads, since OnLoad calls its OnViewReady. Results are copied by reflection into a DataTable
' whose DataView feeds the grid, so header clicks can sort it, and clicking a clinic name sends
' that row's hidden ID to the presenter.
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.CodeController.Interface
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Library.Application
Imports System.Reflection
<Microsoft.Practices.CompositeUI.SmartParts.SmartPartAttribute()> _
Public Class ClinicSearchView
  Inherits Infrastructure.Layout.BaseClass_Form
  Implements IClinicSearchView

  ''' <summary>
  ''' Set only through the Presenter property; every handler and bind method dereferences it, so the
  ''' view cannot work until it is injected.
  ''' </summary>
  Private _presenter As ClinicSearchViewPresenter
  ''' <summary>
  ''' Replaced by the result table's default view on each non-empty bind; the grid is bound to this
  ''' view so it can be sorted.
  ''' </summary>
  Dim _dView As New Data.DataView

#Region " Windows Form Designer generated code "

  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' A form that is not top-level can be added to another container as a child control, which is
    ' how this smart part is hosted.
    Me.TopLevel = False

    ' Add any initialization after the InitializeComponent() call.

  End Sub

#End Region

  ''' <summary>
  ''' True when the last header-click sort was ascending; the next click on the same column reads it
  ''' to decide whether to flip to descending.
  ''' </summary>
  Dim ascending As Boolean = False
  ''' <summary>
  ''' Holds the DataPropertyName of every header click in order; only the last two entries are
  ''' compared.
  ''' </summary>
  Dim clickeditems As New ArrayList()

  Protected Overrides Sub OnShown(ByVal e As EventArgs)

    MyBase.OnShown(e)
    ' Runs after the base handler, so the form is already shown when focus moves to the clinic
    ' number box.
    Me.txtClinicIDMain.Focus()

  End Sub

#Region "Public_Methods"

#Region "Grid Click Event"

    ''' <summary>
    ''' Handles the ClinicName link
    ''' </summary>
    Private Sub GrdSearchResults_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdSearchResults.CellContentClick

        ' RowIndex is -1 for the header row. The hidden ClinicGuid column is bound to ID.
        If e.RowIndex <> -1 And e.ColumnIndex = ClinicName.Index Then
            Dim o As Object = Me.grdSearchResults.Rows(e.RowIndex).Cells(ClinicGuid.Index).Value
            ' Any value that is not a Guid, including DBNull for a missing ID, is ignored and
            ' nothing is sent to the presenter.
            If TypeOf (o) Is Guid Then
                Me._presenter.SetSearchGuidID(CType(o, Guid))
            End If
        End If
    End Sub

#End Region

#Region "Bind Data Grid"

    ''' <summary>
    ''' Populates the binding source and gird on the VIEW
    ''' </summary>
    Public Sub BindDataGrid() Implements IClinicSearchView.BindDataGrid
        ' With no results object nothing is rebound, but the first-cell selection at the end still
        ' runs on whatever the grid already shows.
        If Not _presenter.ClinicSearchResultsData Is Nothing Then

            Me.BindingSource_Clinic.DataSource = _presenter.ClinicSearchResultsData.FilterClinicSearchList
            Dim searchResult As cClinicSearch
            For Each searchResult In Me.BindingSource_Clinic
                ' Each result's StatusName is derived here: "A" by default, "D" when the status
                ' end date is before today. An end date of yesterday gives "D", while today, a
                ' future date or no date keeps "A". The text comes from the presenter's status
                ' code collection.
                Dim StatusCode As String = "A"
                If (searchResult.StatusEndDtDate.HasValue AndAlso searchResult.StatusEndDtDate.Value < Today.Date) Then
                    StatusCode = "D"
                End If
                searchResult.StatusName = _presenter.RecordStatusCodeTypes(StatusCode)
            Next
              Dim dt As New Data.DataTable()

        ' The column layout is read from the first item's properties, so an empty list is bound
        ' directly instead of through a DataTable.
        If BindingSource_Clinic.Count > 0 Then
            'Adding Columns to coresponding DataTable   
            Dim columns() As PropertyInfo = BindingSource_Clinic.Item(0).[GetType]().GetProperties()
            Dim dataTableColumns As New List(Of String)()
            For Each pro As PropertyInfo In columns
                Dim typeName As String = pro.PropertyType.Name
                ' Nullable types default to String columns; only nullable Int32 and DateTimeOffset
                ' keep a typed column. For example, Nullable(Of Int32) becomes System.Int32, while
                ' Nullable(Of Boolean) becomes System.String.
                If typeName.StartsWith("Nullable`1") Then
                    typeName = "String"
                End If
                If pro.PropertyType.FullName.StartsWith("System.Nullable`1[[System.Int32") Then
                    typeName = "Int32"
                End If
                If pro.PropertyType.FullName.StartsWith("System.Nullable`1[[System.DateTimeOffset") Then
                    typeName = "DateTimeOffset"
                End If
                ' Type.GetType resolves this prefixed name, which works for types directly under
                ' System, such as System.String or System.Int32.
                typeName = "System." & typeName
                'Setting column names as properties name  
                Dim colType As Type = Type.GetType(typeName)
                ' A Hashtable property gets a column added without a type, which a DataColumn
                ' treats as String.
                If Not typeName = "System.Hashtable" Then
                    dt.Columns.Add(pro.Name, colType)
                    dataTableColumns.Add(pro.Name)
                Else
                    dt.Columns.Add(pro.Name)
                    dataTableColumns.Add(pro.Name)
                End If
            Next
                ' getValues returns values in the same order as dataTableColumns, so each row
                ' lines up with the columns added above.
                For Each eitem As cClinicSearch In BindingSource_Clinic
                    Dim values As Object() = getValues(dataTableColumns, eitem)
                dt.Rows.Add(values)
            Next


           _dView = dt.DefaultView
            'Fill the dataGridView with the view  
           grdSearchResults.DataSource = _dView

        Else
            grdSearchResults.DataSource = Me.BindingSource_Clinic
        End If
        End If
        ' Selecting the first cell gives the grid a current row after every bind.
        If Me.grdSearchResults.Rows.Count > 0 Then Me.grdSearchResults.CurrentCell = Me.grdSearchResults(0, 0)

    End Sub

    ''' <summary>
    ''' Gets the column values of binding list for perticular instance  
    ''' </summary>
  Public Function getValues(ByVal columns As List(Of String), ByVal instance As Object) As Object()
        ' Sized to the column list, so position i holds the value of the property named by
        ' columns(i), read by reflection from the instance.
        Dim values As Object() = New Object(columns.Count - 1) {}
        Dim colIndx As Int16 = 0
        For Each column As String In columns
            Dim pro As PropertyInfo = instance.GetType().GetProperty(column)
            values(colIndx) = pro.GetValue(instance, Nothing)
            colIndx = colIndx + 1S
        Next
        Return values

    End Function

    ''' <summary>
    ''' Populates the binding source and gird on the VIEW
    ''' </summary>
    Public Sub BindDataStatusCombo() Implements IClinicSearchView.BindDataStatusCombo

        Me.BindingSource_Status.DataSource = _presenter.RecordStatusCodeTypes.cCodeList
        Me.cboStatusMain.DataSource = Me.BindingSource_Status
        Me.cboStatusMain.DisplayMember = "LongDc"
        Me.cboStatusMain.ValueMember = "Status"
        ' Must run after binding because it walks the combo's items. Changing SelectedIndex also
        ' moves BindingSource_Status.Current, which CurrentBoundStatus reads.
        Me.SelectDefaultActiveCode()

    End Sub

    ''' <summary>
    ''' Populates the binding source and gird on the VIEW
    ''' </summary>
    Public Sub BindDataLocalAgencyCombo() Implements IClinicSearchView.BindDataLocalAgencyCombo
        Me.BindingSource_LocalAgency.DataSource = _presenter.ClinicsData.cLocalAgencyList
        Me.cboLocalAgencyID.DataSource = Me.BindingSource_LocalAgency
        Me.cboLocalAgencyID.DisplayMember = "LocalAgency_FFID_Name"
        ' The search button parses this value member as a Short.
        Me.cboLocalAgencyID.ValueMember = "FFLocalAgencyID"
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' ObjectBuilder creates a new presenter and injects it through this setter when the view is
    ''' built.
    ''' </summary>
    <Microsoft.Practices.ObjectBuilder.CreateNew()> _
    Public WriteOnly Property Presenter() As ClinicSearchViewPresenter
        Set(ByVal Value As ClinicSearchViewPresenter)
            Me._presenter = Value
            ' The back-link lets the presenter call this view's interface members.
            Me._presenter.View = Me
        End Set
    End Property

    Public ReadOnly Property CurrentBoundStatus() As CodeController.Interface.BusinessEntities.cCode Implements IClinicSearchView.CurrentBoundStatus
        Get

            ' Nothing when the status list is empty, which the search button checks before reading
            ' AssignedCd.
            Return CType(Me.BindingSource_Status.Current,  _
               Global.TALMEBEX.CodeController.Interface.BusinessEntities.cCode)

        End Get
    End Property

    Public Sub btnOnclick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim selectedLA As Nullable(Of Int16)
        Dim selectedClinicID As Nullable(Of Int32)
        Dim selectedClinicName As String
        Dim selectedStatus As String = Nothing
        Dim typedClinicID As Integer

        ' A blank or "0" local agency means no agency filter. Any other value must parse as a
        ' Short.
        If Me.cboLocalAgencyID.SelectedValue.ToString().Trim() = "" Or Me.cboLocalAgencyID.SelectedValue.ToString().Trim() = "0" Then
            selectedLA = Nothing
        Else
            selectedLA = Short.Parse(Me.cboLocalAgencyID.SelectedValue.ToString().Trim())
        End If

        If Me.txtClinicIDMain.Text.Trim() = "" Then
            selectedClinicID = Nothing
        ElseIf Integer.TryParse(Me.txtClinicIDMain.Text, typedClinicID) Then
            selectedClinicID = typedClinicID
        Else
            ' Text that is not a clinic number (pasted, say) matches no clinic.
            _presenter.CreateNoResultsError(False)
            Exit Sub
        End If
        If Me.txtClinicNameMain.Text.Trim() = "" Then
            selectedClinicName = Nothing
        Else
            selectedClinicName = Me.txtClinicNameMain.Text.Trim()
        End If

        ' A status filter is set only when the current code's AssignedCd is not blank; otherwise
        ' selectedStatus stays Nothing.
        If Not Me.CurrentBoundStatus() Is Nothing AndAlso Not Me.CurrentBoundStatus().AssignedCd.Trim() = "" Then
            selectedStatus = Me.CurrentBoundStatus().AssignedCd.Trim()
        End If

        _presenter.SearchClinics(selectedClinicID, selectedClinicName, selectedLA, selectedStatus)

    End Sub

#End Region

#End Region

#Region " ColumnHeaderClick for sorting"

  Private Sub grdSearchResults_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdSearchResults.ColumnHeaderMouseClick
    Dim sortingOrder As Integer = 0
    Dim cellClickedIndex As Integer = 0
    Dim valueInPreviousClickedCell As String = String.Empty
    Dim valueInCurrentClickedCell As String = String.Empty
    ' An empty grid is not sorted, and clicks on it are not recorded.
    If grdSearchResults.RowCount > 0 Then
      cellClickedIndex = e.ColumnIndex
      valueInPreviousClickedCell = grdSearchResults.Columns(cellClickedIndex).DataPropertyName
      valueInCurrentClickedCell = grdSearchResults.Columns(cellClickedIndex).DataPropertyName
      clickeditems.Add(valueInCurrentClickedCell)
      Dim totalClickedCount As Integer = clickeditems.Count
      ' Trace on one column: the first click sorts ascending (0). The second click matches the
      ' previous one with ascending True, so it sorts descending (1). The third click finds
      ' ascending False and sorts ascending again. Moving to a different column always starts
      ' ascending.
      If totalClickedCount >= 2 Then
        valueInPreviousClickedCell = clickeditems.Item(totalClickedCount - 2).ToString()
        If valueInPreviousClickedCell <> valueInCurrentClickedCell Then
          sortingOrder = 0
        ElseIf Not ascending Then
          sortingOrder = 0
        Else
          sortingOrder = 1
        End If
      Else
        sortingOrder = 0
      End If
      ' sortingOrder 0 and 1 map to ListSortDirection.Ascending and Descending.
      grdSearchResults.Sort(grdSearchResults.Columns(cellClickedIndex), CType(sortingOrder, System.ComponentModel.ListSortDirection))
      ascending = sortingOrder = 0
      grdSearchResults.Refresh()
    End If
  End Sub

#End Region

#Region "Private_Methods"

  ''' <summary>
  ''' Steps SelectedIndex through the items until one's trimmed AssignedCd equals the presenter's
  ''' default. If none matches, the last item stays selected. An empty list leaves the selection
  ''' unchanged.
  ''' </summary>
  Public Sub SelectDefaultActiveCode()
    For index As Integer = 0 To cboStatusMain.Items.Count - 1
      cboStatusMain.SelectedIndex = index
      If CType(cboStatusMain.SelectedItem, TALMEBEX.CodeController.Interface.BusinessEntities.cCode).AssignedCd.Trim() = _presenter.DefaultAgencyStatusCode Then
        cboStatusMain.SelectedIndex = index
        Exit Sub
      End If
    Next
  End Sub

#End Region

  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    ' The presenter is prepared before the base OnLoad raises Load, so its setup runs first. The
    ' grid style is applied after that.
    _presenter.OnViewReady()
    MyBase.OnLoad(e)
    grdSearchResults.SetGridStyle()
  End Sub

End Class
