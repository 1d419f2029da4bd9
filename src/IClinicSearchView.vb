' Declares what a clinic search view must implement: binding its status combo, local agency combo
' and grid, and reporting the currently bound status.
Imports TALMEBEX.CodeController.Interface.BusinessEntities

Public Interface IClinicSearchView

#Region "Gui Properties and Functions"

    Sub BindDataStatusCombo()
    Sub BindDataLocalAgencyCombo()
    Sub BindDataGrid()
    ReadOnly Property CurrentBoundStatus() As cCode

#End Region

End Interface
