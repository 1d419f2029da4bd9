' Maps clinic data both ways between the client entities of the ClinicSearch interface (types
' prefixed with c) and the system administration service's business objects, and re-exposes the
' infrastructure constant-name classes under this module's Constants namespace.
' ClinicListTranslator copies a service record field by field into a client entity and records
' each starting value in OriginalValues. It converts the status dates from UTC to local time,
' keeps the raw UTC values in the AsSaved properties, and sends those raw values back when a date
' is unedited. The two dataset translators pair a record list and a deleted-record list with a
' session ID, and pass each element array to the supplied translator service. Session and stfp IDs
' and the user-name map come from constructor arguments or properties, or from a new LoginService
' when unset.
Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Services.SystemAdministration
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.LoginController.Services
Imports TALMEBEX.LoginController.Interface.Services

Namespace Constants
    ''' <summary>
    ''' These four empty subclasses make the inherited shared constant names reachable as
    ''' Constants.WorkspaceNames, Constants.CommandNames and so on inside this module.
    ''' </summary>
    Public Class WorkspaceNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.WorkspaceNames
    End Class

    Public Class CommandNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.CommandNames
    End Class

    Public Class UIExtensionSiteNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.UIExtensionSiteNames
    End Class

    Public Class EventTopicNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.EventTopicNames
    End Class
End Namespace

Namespace EntityTranslators
    ''' <summary>
    ''' Converts a single clinic record, pairing the client cClinicList with the service ClinicList.
    ''' </summary>
    Public Class ClinicListTranslator
        Inherits TALMEBEX.Infrastructure.Library.EntityTranslators.EntityMapperTranslator(Of TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicList, TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicList)

        ''' <summary>
        ''' Optional stfp ID, supplied by the constructor or StfpID; when left empty, GetStfpID asks
        ''' the login service instead.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' Cached map from user ID to user name; it stays Nothing until passed in or first loaded
        ''' by GetUserName.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Lets a caller preset the stfp ID and user map so neither lookup has to contact the login
        ''' service.
        ''' </summary>
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            _stfpId = stfpId
            _users = users
        End Sub

        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(ByVal value As Guid)
                _stfpId = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the stored ID when one was set and otherwise returns whatever
        ''' LoginService.GetStfpID gives, without caching it in the field.
        ''' </summary>
        Private Function GetStfpID() As Guid
            Dim stfpId As Guid = Guid.Empty
            Dim loginSvc As ILoginService

            ' For a Guid both tests hold only when the field is Guid.Empty, so an unset ID and an
            ' explicitly empty one both lead to the lookup.
            If _stfpId.Equals(Nothing) OrElse _stfpId.Equals(Guid.Empty) Then
                loginSvc = New LoginService()
                stfpId = loginSvc.GetStfpID()
            Else
                stfpId = _stfpId
            End If

            Return stfpId
        End Function

        ''' <summary>
        ''' Returns the name for id, or String.Empty when the map has no entry for it or could not
        ''' be obtained.
        ''' </summary>
        Private Function GetUserName(ByVal id As Guid) As String
            Dim userName As String = String.Empty
            Dim loginSvc As ILoginService

            ' The map loads at most once per instance while the load succeeds; if GetUserNames
            ' returns Nothing, each later call tries again.
            If _users Is Nothing Then
                loginSvc = New LoginService()
                _users = loginSvc.GetUserNames()
            End If

            ' Guards the case where the login service returned no map, so the ContainsKey lookup
            ' is skipped rather than run on Nothing.
            If Not _users Is Nothing Then
                If _users.ContainsKey(id) Then
                    userName = _users(id)
                End If
            End If

            Return userName
        End Function


        ''' <summary>
        ''' Builds a new service object from the client entity for sending back to the service;
        ''' plain fields copy straight across, but status dates are chosen so that unedited values
        ''' go back exactly as the service sent them.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicList) As TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicList
            Dim sa As New Services.SystemAdministration.BusinessObjects.ClinicList

            ' The new and changed flags are copied along with the data.
            sa.isNew = value.isNew
            sa.isChanged = value.isChanged

            With sa
                .ID = value.ID
                .LA_ID = value.LA_ID
                .FFClinicID = value.FFClinicID
                .FFLocalAgencyID = value.FFLocalAgencyID
                .Name = value.Name
                .LocalAgencyName = value.LocalAgencyName
                .DisconnectedClinicIn = value.DisconnectedClinicIn
                .NDTComputerNm = value.NDTComputerNm
                .NDTInstanceNm = value.NDTInstanceNm
                .InventoryPointIn = value.InventoryPointIn
                .ScalesUsedCd = value.ScalesUsedCd
                .AltitudeCd = value.AltitudeCd
                .FiIssuedNr = value.FiIssuedNr
                .SeparateSnapshotIn = value.SeparateSnapshotIn
                .AutoDialerIn = value.AutoDialerIn
                .AllowLogonIn = value.AllowLogonIn
                .ScheduleIntervalNr = value.ScheduleIntervalNr
                ' A field counts as unedited when the saved UTC value, converted to local time,
                ' still equals what is shown. For example, 14:00 UTC is shown as 09:00 at UTC-5;
                ' if the field still reads 09:00, the 14:00 UTC value goes back untouched.
                ' Otherwise the edited local value is sent, converted to UTC.
                If value.StatusEffectiveDtAsSaved.ToLocalTime().Equals(value.StatusEffectiveDt) Then
                    ' DateTime.ToLocalTime treats an Unspecified kind as UTC, so the comparison
                    ' works when the saved value arrives without a kind set.
                    .StatusEffectiveDt = value.StatusEffectiveDtAsSaved
                Else
                    .StatusEffectiveDt = value.StatusEffectiveDt.ToUniversalTime()
                End If
                'We need to pass what the database sent; any other value will cause
                'optimistic concurrency to fail.

                If (value.StatusEndDt.HasValue AndAlso value.StatusEndDtAsSaved.HasValue AndAlso value.StatusEndDtAsSaved.Value.ToLocalTime().Equals(value.StatusEndDt.Value)) _
                    OrElse (Not value.StatusEndDt.HasValue AndAlso Not value.StatusEndDtAsSaved.HasValue) Then
                    ' Takes the saved value in two cases: both dates are present and the saved
                    ' one, converted to local, equals the shown one; or both are Nothing. For
                    ' example, an end date never set stays Nothing on both sides and goes back as
                    ' Nothing.
                    .StatusEndDt = value.StatusEndDtAsSaved
                Else
                    ' Covers an end date that was edited, cleared to Nothing, or added where none
                    ' had been saved, in UTC.
                    .StatusEndDt = value.StatusEndDt?.ToUniversalTime()
                End If
            End With

            Return sa
        End Function

        ''' <summary>
        ''' Builds a new client entity from a service record; each field value is recorded in
        ''' OriginalValues under its property name, which later shows which fields the user changed.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicList) As TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicList
            Dim sa As New BusinessEntities.cClinicList()

            ' OriginalValues is cleared first so it holds only the values added below.
            sa.OriginalValues.Clear()

            'Prepare the xxxAsSaved properties for updating
            With sa
                .ID = value.ID
                ' Every key matches the property name it records, so each one must stay in step if
                ' a property is renamed.
                .OriginalValues.Add("ID", value.ID)

                .LA_ID = value.LA_ID
                .OriginalValues.Add("LA_ID", value.LA_ID)

                .FFClinicID = value.FFClinicID
                .OriginalValues.Add("FFClinicID", value.FFClinicID)

                .FFLocalAgencyID = value.FFLocalAgencyID
                .OriginalValues.Add("FFLocalAgencyID", value.FFLocalAgencyID)

                .Name = value.Name
                .OriginalValues.Add("Name", value.Name)

                .LocalAgencyName = value.LocalAgencyName
                .OriginalValues.Add("LocalAgencyName", value.LocalAgencyName)

                .DisconnectedClinicIn = value.DisconnectedClinicIn
                .OriginalValues.Add("DisconnectedClinicIn", value.DisconnectedClinicIn)

                .NDTComputerNm = value.NDTComputerNm
                .OriginalValues.Add("NDTComputerNm", value.NDTComputerNm)

                .NDTInstanceNm = value.NDTInstanceNm
                .OriginalValues.Add("NDTInstanceNm", value.NDTInstanceNm)

                .InventoryPointIn = value.InventoryPointIn
                .OriginalValues.Add("InventoryPointIn", value.InventoryPointIn)

                .ScalesUsedCd = value.ScalesUsedCd
                .OriginalValues.Add("ScalesUsedCd", value.ScalesUsedCd)

                .AltitudeCd = value.AltitudeCd
                .OriginalValues.Add("AltitudeCd", value.AltitudeCd)

                .FiIssuedNr = value.FiIssuedNr
                .OriginalValues.Add("FiIssuedNr", value.FiIssuedNr)

                .SeparateSnapshotIn = value.SeparateSnapshotIn
                .OriginalValues.Add("SeparateSnapshotIn", value.SeparateSnapshotIn)

                .AutoDialerIn = value.AutoDialerIn
                .OriginalValues.Add("AutoDialerIn", value.AutoDialerIn)

                .AllowLogonIn = value.AllowLogonIn
                .OriginalValues.Add("AllowLogonIn", value.AllowLogonIn)

                .ScheduleIntervalNr = value.ScheduleIntervalNr
                .OriginalValues.Add("ScheduleIntervalNr", value.ScheduleIntervalNr)

                'Convert to local time for the user
                .StatusEffectiveDt = value.StatusEffectiveDt.ToLocalTime()
                'Save the UTC value as send by the DAL for passing back
                'with updates.
                .StatusEffectiveDtAsSaved = value.StatusEffectiveDt
                'Set only date for user
                .StatusEffectiveDtDate = .StatusEffectiveDt.Date
                ' The recorded original is the converted local value the user sees, not the UTC
                ' value, so a later comparison against the displayed field is local to local.
                .OriginalValues.Add("StatusEffectiveDt", .StatusEffectiveDt)

                ' The end date is optional, so conversion and the date-only part happen only when
                ' a value exists.
                If value.StatusEndDt.HasValue Then
                    .StatusEndDt = value.StatusEndDt.Value.ToLocalTime()
                    .StatusEndDtAsSaved = value.StatusEndDt
                    .StatusEndDtDate = .StatusEndDt.Value.Date
                Else
                    ' With no end date, the shown value, saved value and date part are all
                    ' Nothing, which is the both-absent case BusinessToService passes back
                    ' unchanged.
                    .StatusEndDt = value.StatusEndDt
                    .StatusEndDtAsSaved = value.StatusEndDt
                    .StatusEndDtDate = Nothing
                End If
                ' Records the local end date, or Nothing when none was saved.
                .OriginalValues.Add("StatusEndDt", .StatusEndDt)
            End With

            Return sa
        End Function
    End Class

    ''' <summary>
    ''' Converts a clinic dataset, which is a list of clinics, a list of deleted clinics, a session
    ''' ID and service messages.
    ''' </summary>
    Public Class ClinicsDatasetTranslator
        Inherits TALMEBEX.Infrastructure.Library.EntityTranslators.EntityMapperTranslator(Of TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicsDatasetEntity, TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicsDatasetEntity)

        ''' <summary>
        ''' Optional session ID; when empty, GetSessionID fetches one from the login service.
        ''' </summary>
        Private _sessionId As Guid

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal sessionId As Guid)
            _sessionId = sessionId
        End Sub


        Public Overridable Property SessionID() As Guid
            Get
                Return _sessionId
            End Get
            Set(ByVal value As Guid)
                _sessionId = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the preset session ID if it is non-empty, otherwise a fresh one from
        ''' LoginService, which is not stored back in the field.
        ''' </summary>
        Private Function GetSessionID() As Guid
            Dim sessionId As Guid = Guid.Empty
            Dim loginSvc As ILoginService

            If _sessionId.Equals(Nothing) OrElse _sessionId.Equals(Guid.Empty) Then
                loginSvc = New LoginService()
                sessionId = loginSvc.GetSessionID()
            Else
                sessionId = _sessionId
            End If

            Return sessionId
        End Function

        ''' <summary>
        ''' Each outgoing dataset is stamped with a session ID, and both client lists are converted
        ''' element by element by the translator service.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicsDatasetEntity) As TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicsDatasetEntity
            Dim sa As New Services.SystemAdministration.BusinessObjects.ClinicsDatasetEntity
            With sa
                .SessionID = GetSessionID()
                ' ToArray gives a typed array that DirectCast treats as Object() through array
                ' covariance for reference types; the service then picks the translator registered
                ' for the element type to produce Clinic objects.
                .ClinicList = service.Translate(Of Services.SystemAdministration.BusinessObjects.Clinic())(DirectCast(value.cClinicList.ToArray(), Object()))
                ' Deleted clinics go in their own list, separate from the current ones, and are
                ' translated the same way.
                .ClinicDeletedList = service.Translate(Of Services.SystemAdministration.BusinessObjects.Clinic())(DirectCast(value.cClinicDeletedList.ToArray(), Object()))
            End With
            Return sa
        End Function

        ''' <summary>
        ''' Builds the client dataset from a service reply; no session ID is copied back, only
        ''' messages and the two lists.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicsDatasetEntity) As TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicsDatasetEntity
            Dim cClinicsDatasetEntity As New BusinessEntities.cClinicsDatasetEntity()

            ' Service messages are wrapped in a ClientList so the client side sees them alongside
            ' the data.
            cClinicsDatasetEntity.cServiceMessages = New Infrastructure.Interface.BusinessEntities.ClientList(Of String)(value.ServiceMessages)

            ' The service array is translated as a whole into a cClinic array, which then seeds
            ' the ClientList.
            Dim clt As BusinessEntities.cClinic() = service.Translate(Of BusinessEntities.cClinic())(value.ClinicList)
            cClinicsDatasetEntity.cClinicList = New Infrastructure.Interface.BusinessEntities.ClientList(Of BusinessEntities.cClinic)(clt)

            ' The deleted list is translated and wrapped the same way, so it comes back separate
            ' from the current clinics.
            Dim dlt As BusinessEntities.cClinic() = service.Translate(Of BusinessEntities.cClinic())(value.ClinicDeletedList)
            cClinicsDatasetEntity.cClinicDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of BusinessEntities.cClinic)(dlt)

            Return cClinicsDatasetEntity
        End Function
    End Class

    ''' <summary>
    ''' Follows the same pattern as ClinicsDatasetTranslator, but for clinic search results, whose
    ''' elements are ClinicSearch and cClinicSearch records.
    ''' </summary>
    Public Class ClinicSearchResultsDatasetTranslator
        Inherits TALMEBEX.Infrastructure.Library.EntityTranslators.EntityMapperTranslator(Of TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicSearchResultsDatasetEntity, TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicSearchResultsDatasetEntity)

        Private _sessionId As Guid

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal sessionId As Guid)
            _sessionId = sessionId
        End Sub


        Public Overridable Property SessionID() As Guid
            Get
                Return _sessionId
            End Get
            Set(ByVal value As Guid)
                _sessionId = value
            End Set
        End Property

        ''' <summary>
        ''' Same fallback as the other translators: the preset ID if it is non-empty, otherwise one
        ''' from a new LoginService.
        ''' </summary>
        Private Function GetSessionID() As Guid
            Dim sessionId As Guid = Guid.Empty
            Dim loginSvc As ILoginService

            If _sessionId.Equals(Nothing) OrElse _sessionId.Equals(Guid.Empty) Then
                loginSvc = New LoginService()
                sessionId = loginSvc.GetSessionID()
            Else
                sessionId = _sessionId
            End If

            Return sessionId
        End Function

        ''' <summary>
        ''' Stamps the outgoing search results with a session ID and translates both the result list
        ''' and the deleted list through the service.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicSearchResultsDatasetEntity) As TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicSearchResultsDatasetEntity
            Dim sa As New Services.SystemAdministration.BusinessObjects.ClinicSearchResultsDatasetEntity
            With sa
                .SessionID = GetSessionID()
                ' The Object() cast lets the service's untyped Translate call choose the
                ' translator for ClinicSearch elements.
                .ClinicSearchList = service.Translate(Of Services.SystemAdministration.BusinessObjects.ClinicSearch())(DirectCast(value.cClinicSearchList.ToArray(), Object()))
                .ClinicSearchDeletedList = service.Translate(Of Services.SystemAdministration.BusinessObjects.ClinicSearch())(DirectCast(value.cClinicSearchDeletedList.ToArray(), Object()))
            End With
            Return sa
        End Function

        ''' <summary>
        ''' Rebuilds the client search results: service messages first, then the current list and
        ''' the deleted list, each translated and wrapped in a ClientList.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService, ByVal value As TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicSearchResultsDatasetEntity) As TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicSearchResultsDatasetEntity
            Dim cClinicSearchResultsDatasetEntity As New BusinessEntities.cClinicSearchResultsDatasetEntity()

            cClinicSearchResultsDatasetEntity.cServiceMessages = New Infrastructure.Interface.BusinessEntities.ClientList(Of String)(value.ServiceMessages)

            Dim clt As BusinessEntities.cClinicSearch() = service.Translate(Of BusinessEntities.cClinicSearch())(value.ClinicSearchList)
            cClinicSearchResultsDatasetEntity.cClinicSearchList = New Infrastructure.Interface.BusinessEntities.ClientList(Of BusinessEntities.cClinicSearch)(clt)

            ' Deleted search rows come back in their own list, matching the split that
            ' BusinessToService sends.
            Dim dlt As BusinessEntities.cClinicSearch() = service.Translate(Of BusinessEntities.cClinicSearch())(value.ClinicSearchDeletedList)
            cClinicSearchResultsDatasetEntity.cClinicSearchDeletedList = New Infrastructure.Interface.BusinessEntities.ClientList(Of BusinessEntities.cClinicSearch)(dlt)

            Return cClinicSearchResultsDatasetEntity
        End Function
    End Class
End Namespace
