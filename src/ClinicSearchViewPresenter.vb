' Drives the clinic search screen. It forwards the search criteria to the system admin proxy,
' translates the returned dataset into a typed results entity, filters the rows by their status
' date window, and has the view rebind its grid. Feedback goes out through the globally published
' SendMessages event. Three builders turn numeric error codes into formatted messages, so one
' search can publish up to two message batches in a row. The view's combos get their data from the
' local agency and code services. Selecting a result publishes its Guid only after a permission
' check, and either close topic tears down both the view and this presenter.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.IInfrastructureComponents
Imports TALMEBEX.Infrastructure.Library.ExceptionManagement
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Services
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.SystemAdminProxyService
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface
Imports TALMEBEX.LAClinicCountiesController.Interface
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Services
Imports TALMEBEX.SecurityController.Interface.Services
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.EnterpriseLibrary.Validation


Public Class ClinicSearchViewPresenter
    Inherits Presenter(Of IClinicSearchView)
#Region " private Variables "

    '  Code service private variables 
    Private _codeService As CodeService
    ''' <summary>
    ''' Overwritten by every read of RecordStatusCodeTypes; it is never reused as a cache.
    ''' </summary>
    Private _codeEntity As cCodeType

    Private _errorService As IErrorMessageService
    Private _SystemAdminService As ISystemAdminProxyService
    Private _translator As IEntityTranslatorService
    Private _listClinicsDSEntity As cClinicsDatasetEntity
    Private _clinicDSEntity As cClinicsDatasetEntity
    Private _listClinicSearchDSEntity As cClinicSearchResultsDatasetEntity
    ''' <summary>
    ''' Holds the text of the latest message batch, one message per line; each of the three message
    ''' builders resets it before appending, so batches never mix.
    ''' </summary>
    Private _strErrormsg As New Text.StringBuilder
    ''' <summary>
    ''' Record status code for active; it is returned as the default status and matches the literal
    ''' "A" case in SearchClinics.
    ''' </summary>
    Const _rtActive As String = "A"

#End Region
#Region " constructors "

    Private _laClinicService As LocalAgencyService
    Public Sub New(<ServiceDependency()> ByVal SystemAdminproxyService As ISystemAdminProxyService, _
            <ServiceDependency()> ByVal translator As IEntityTranslatorService, _
            ByVal LaClinicService As LocalAgencyService)

        MyBase.New()
        _translator = translator
        _SystemAdminService = SystemAdminproxyService
        ' The local agency service arrives as a plain constructor argument, while the other two
        ' dependencies are marked with ServiceDependency.
        _laClinicService = LaClinicService
    End Sub

#End Region

    'Code to set guid id when the clinic name link is clicked 
    Public Sub SetSearchGuidID(ByVal SearchID As Guid)
        ' Access is checked against the "Clinic Details" unit rather than this search view; the
        ' Guid is published only when CanAccess is true, otherwise a modal error box is shown and
        ' no event is raised.
        Dim currentClinicAccess As Infrastructure.Interface.IUnitAccess = Setsecurity("Clinic Details")
        If currentClinicAccess.CanAccess Then
            RaiseEvent SendSearchResulttID(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of Guid)(SearchID))
        Else
            MessageBox.Show("You don't have permissions to view the clinic details", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Resolves the security service from the work item on every call and returns the permission
    ''' object for the given unit name; callers read CanAccess on it.
    ''' </summary>
    Public Function Setsecurity(ByVal viewName As String) As TALMEBEX.Infrastructure.Interface.IUnitAccess
        'Get the Security Controller service
        Dim SecurityService As TALMEBEX.SecurityController.Interface.Services.ISecurityService = _
            WorkItem.Services.Get(Of TALMEBEX.SecurityController.Interface.Services.ISecurityService)(True)
        'Now get the Unit Permissions
        Return SecurityService.GetUnitPermission(viewName)
    End Function
    Public Property ClinicSearchResultsData() As cClinicSearchResultsDatasetEntity
        Get
            Return _listClinicSearchDSEntity
        End Get
        Set(ByVal value As cClinicSearchResultsDatasetEntity)
            _listClinicSearchDSEntity = value
        End Set
    End Property

    Public ReadOnly Property ClinicsData() As cLocalAgenciesEntity
        Get
            ' Not cached: every read calls the local agency service again, so binding code should
            ' read it once.
            Return _laClinicService.GetAllLocalAgencies(True)
        End Get
    End Property
    Public ReadOnly Property RecordStatusCodeTypes() As TALMEBEX.CodeController.Interface.BusinessEntities.cCodeType
        Get
            'get a list of code values for codeid 113 (agency record status)
            _codeEntity = _codeService.GetCodeList(113, True)
            Return _codeEntity
        End Get
    End Property

    ''' <summary>
    ''' Default property, so presenter(cdValue) returns the description of a record status code;
    ''' like RecordStatusCodeTypes, it depends on CodeService having been injected first.
    ''' </summary>
    Default Public ReadOnly Property RecordStatusCodeDescription(ByVal cdValue As String) As String
        Get
            'get the Description of the code value passed in for codeid 113 (agency record status)
            Return _codeService.GetCodeDescription(113, cdValue)
        End Get
    End Property
    Public ReadOnly Property DefaultAgencyStatusCode() As String
        Get
            Return _rtActive
        End Get
    End Property

    ''' <summary>
    ''' Filled by the framework through property injection; both code lookups above read this
    ''' service.
    ''' </summary>
    <ServiceDependency()> _
    Public WriteOnly Property CodeService() As CodeService
        Set(ByVal value As CodeService)
            _codeService = value
        End Set

    End Property

    'New code added to pop the error messages 

    ''' <summary>
    ''' Validate Data
    ''' </summary>
    Public Function Validate(ByVal item As cLocalAgency) As Boolean
        ' Runs the validators declared for cLocalAgency; each result's Message is passed to
        ' Convert.ToInt32 below, so it must hold a numeric error code or the conversion throws.
        Dim results As ValidationResults = Microsoft.Practices.EnterpriseLibrary.Validation.Validation.Validate(item)
        Dim objService As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
        Dim tmplist As New ClientList(Of cErrorMessage)

        'Clears the _strErrormsg for new errors
        If _strErrormsg Is Nothing Then
            _strErrormsg = New Text.StringBuilder
        Else
            _strErrormsg.Length = 0
        End If

        For Each errormsg As WICValidationResult In results
            ' A Message of "9032" becomes GetErrorMessage(9032), and the stored text then has its
            ' {0}-style placeholders filled from the result's Parameters.
            Dim msg As cErrorMessage = objService.GetErrorMessage(Convert.ToInt32(errormsg.Message))
            msg.PublicErrorDc = String.Format(msg.PublicErrorDc, errormsg.Parameters)
            'adds each error message to the _strErrormsg variable and properly formats each message
            _strErrormsg.AppendLine(msg.PublicErrorDc)
            tmplist.Add(msg)
        Next
        ' Raised even when the list is empty, so listeners also get an empty batch after a
        ' successful validation.
        RaiseEvent SendMessages(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of TALMEBEX.Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage))(tmplist))

        ' True only when no validation messages were produced.
        Return tmplist.Count = 0
    End Function

    ''' <summary>
    ''' Publishes the no-results message (code 9032) when hasresults is False; when it is True,
    ''' Results stays empty and an empty list is still published, which replaces any earlier batch
    ''' text.
    ''' </summary>
    Public Sub CreateNoResultsError(ByVal hasresults As Boolean)
        Dim Results As New ValidationResults
        Dim objService As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
        Dim tmplist As New ClientList(Of cErrorMessage)
        Dim FieldIDs As List(Of String)

        If Not hasresults Then
            FieldIDs = New List(Of String)
            Results.AddResult(New WICValidationResult(FieldIDs, "9032", Me, "", Nothing, Nothing))
        End If

        'Clears the _strErrormsg for new errors
        If _strErrormsg Is Nothing Then
            _strErrormsg = New Text.StringBuilder
        Else
            _strErrormsg.Length = 0
        End If

        For Each errormsg As WICValidationResult In Results
            Dim msg As cErrorMessage = objService.GetErrorMessage(Convert.ToInt32(errormsg.Message))
            msg.PublicErrorDc = String.Format(msg.PublicErrorDc, errormsg.Parameters)
            'adds each error message to the _strErrormsg variable and properly formats each message
            _strErrormsg.AppendLine(msg.PublicErrorDc)
            tmplist.Add(msg)

        Next

        RaiseEvent SendMessages(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of TALMEBEX.Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage))(tmplist))

    End Sub
    ''' <summary>
    ''' Always publishes exactly one message, code 2321, with no field IDs or parameters.
    ''' </summary>
    Public Sub NoSearchCriteriaError()
        Dim Results As New ValidationResults
        Dim objService As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)(True)
        Dim tmplist As New ClientList(Of cErrorMessage)
        Dim FieldIDs As New List(Of String)

        Results.AddResult(New WICValidationResult(FieldIDs, "2321", Me, "", Nothing, Nothing))

        'Clears the _strErrormsg for new errors
        If _strErrormsg Is Nothing Then
            _strErrormsg = New Text.StringBuilder
        Else
            _strErrormsg.Length = 0
        End If

        For Each errormsg As WICValidationResult In Results
            Dim msg As cErrorMessage = objService.GetErrorMessage(Convert.ToInt32(errormsg.Message))
            msg.PublicErrorDc = String.Format(msg.PublicErrorDc, errormsg.Parameters)
            'adds each error message to the _strErrormsg variable and properly formats each message
            _strErrormsg.AppendLine(msg.PublicErrorDc)
            tmplist.Add(msg)

        Next
        RaiseEvent SendMessages(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of TALMEBEX.Infrastructure.Interface.BusinessEntities.ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage))(tmplist))

    End Sub

    'END new code added to pop the error messages


#Region " public methods "
    ''' <summary>
    ''' Steps run in a fixed order: proxy call, translation, status filtering into
    ''' FilterClinicSearchList, grid rebind, then messages. The grid binds through
    ''' ClinicSearchResultsData, so filtering must finish before BindDataGrid.
    ''' </summary>
    Public Sub SearchClinics(ByVal clinicID As Integer?, ByVal clinicName As String, ByVal agencyID As Short?, ByVal status As String)
        Dim oDSSearchResults As ClinicSearchResultsDatasetEntity
        Try
            ' pass the call on to the system admin proxy service , which will function as a client
            ' proxy to the system admin service

            oDSSearchResults = _SystemAdminService.SearchClinic(clinicID, clinicName, agencyID, status)

            'convert the dataset to a cClinicSearchResultsDatasetEntity
            _listClinicSearchDSEntity = _translator.Translate(Of cClinicSearchResultsDatasetEntity)(oDSSearchResults)
            ' A Nothing or empty translation skips filtering entirely and falls through to the
            ' no-results message.
            If _listClinicSearchDSEntity IsNot Nothing AndAlso _listClinicSearchDSEntity.cClinicSearchList.Count > 0 Then
                ' With no status every returned row is kept; only "A" and "D" select rows, and any
                ' other code leaves filteredItems Nothing, so nothing is added.
                If Not status Is Nothing Then
                    Dim filteredItems As IEnumerable(Of cClinicSearch) = Nothing

                    Select Case status
                        ' Active means the effective date has arrived and the end date is absent
                        ' or not yet past; a row effective yesterday and ending today still
                        ' passes.
                        Case "A"
                            'Only get active items
                            filteredItems = _
                            From Item In _listClinicSearchDSEntity.cClinicSearchList _
                            Where Item.StatusEffectiveDtDate <= Date.Today _
                            AndAlso (Item.StatusEndDtDate Is Nothing OrElse Item.StatusEndDtDate.Value >= Date.Today)

                        ' The exact complement of the active test: either not yet effective, or
                        ' ended before today, such as an end date of yesterday.
                        Case "D"
                            'Only get inactive items
                            filteredItems = _
                            From Item In _listClinicSearchDSEntity.cClinicSearchList _
                            Where Item.StatusEffectiveDtDate > Date.Today _
                            OrElse (Not Item.StatusEndDtDate Is Nothing AndAlso Item.StatusEndDtDate.Value < Date.Today)
                    End Select

                    ' filteredItems is a deferred query, so Count and AddRange each walk the
                    ' source list again.
                    If filteredItems IsNot Nothing AndAlso filteredItems.Count > 0 Then
                        _listClinicSearchDSEntity.FilterClinicSearchList.AddRange(filteredItems)
                    End If
                Else
                    _listClinicSearchDSEntity.FilterClinicSearchList.AddRange(_listClinicSearchDSEntity.cClinicSearchList)

                End If
            End If

            View.BindDataGrid()

            ' A Nothing entity counts the same as an empty filtered list.
            If ClinicSearchResultsData Is Nothing OrElse ClinicSearchResultsData.FilterClinicSearchList.Count = 0 Then
                CreateNoResultsError(False)
            Else
                CreateNoResultsError(True)
            End If

            ' In VB, comparing a String with = treats Nothing as empty, so clinicName and status
            ' match both Nothing and "". This check runs after the results message, so a search
            ' with no criteria publishes two batches.
            If clinicID Is Nothing And clinicName = String.Empty And status = Nothing And agencyID Is Nothing Then
                NoSearchCriteriaError()
            End If

        Catch ex As System.Exception
            'error caught in the clinic search presenter
            System.Diagnostics.Debug.Write(ex.Message)
            ' Throw without an argument rethrows after the debug trace and keeps the original
            ' stack trace.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Global scope on the "ShowMessages" topic means every subscriber in the application receives
    ''' each batch.
    ''' </summary>
    <Microsoft.Practices.CompositeUI.EventBroker.EventPublication("ShowMessages", Microsoft.Practices.CompositeUI.EventBroker.PublicationScope.Global)> _
    Public Event SendMessages As EventHandler(Of TALMEBEX.Infrastructure.Interface.EventArgs(Of TALMEBEX.Infrastructure.Interface.BusinessEntities.ClientList(Of TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage)))
    <Microsoft.Practices.CompositeUI.EventBroker.EventPublication("Set Clinic ID", Microsoft.Practices.CompositeUI.EventBroker.PublicationScope.Global)> _
    Public Event SendSearchResulttID As EventHandler(Of TALMEBEX.Infrastructure.Interface.EventArgs(Of Guid))

#End Region

#Region " public overrides "

    ''' <summary>
    ''' Both combos are bound before the system message is shown.
    ''' </summary>
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()

        View.BindDataLocalAgencyCombo()
        View.BindDataStatusCombo()
        ShowSystemMessage()
    End Sub

#End Region

    ''' <summary>
    ''' Closes through the base class, disposes the view when it implements IDisposable, then
    ''' disposes this presenter, which must not be used afterwards.
    ''' </summary>
    Public Sub OnCloseView()
        MyBase.CloseView()

        If TypeOf View Is IDisposable Then
            DirectCast(View, IDisposable).Dispose()
        End If
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The system message is removed before anything is disposed; e is not read.
    ''' </summary>
    Private Sub CloseMyView(ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))

        RemoveSystemMessage()
        OnCloseView()

    End Sub

    ''' <summary>
    ''' Close Clinic Search View
    ''' </summary>
    <Microsoft.Practices.CompositeUI.EventBroker.EventSubscription("CloseYourView", Thread:=Microsoft.Practices.CompositeUI.EventBroker.ThreadOption.UserInterface)> _
    Public Sub OnCloseMyView(ByVal sender As Object, ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))

        ' Runs on the UI thread and shares the same teardown path as the "Close" topic below.
        CloseMyView(e)

    End Sub

    ''' <summary>
    ''' Close Clinic Search View
    ''' </summary>
    <Microsoft.Practices.CompositeUI.EventBroker.EventSubscription("Close", Thread:=Microsoft.Practices.CompositeUI.EventBroker.ThreadOption.UserInterface)> _
    Public Sub OnClose(ByVal sender As Object, ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))

        CloseMyView(e)

    End Sub

End Class
