' Converts clinic records in both directions between the client-side cClinic object and the Clinic
' entity that BusinessToService returns. ServiceToBusiness copies each field, records the loaded
' values in OriginalValues, turns dates into local time and keeps the unconverted values in the
' AsSaved properties. BusinessToService uses those AsSaved values to send unedited dates back
' untouched, and stamps insert and modify audit ids and UTC times on new or changed records. The
' staff id and the user-name lookup come from the constructor or, failing that, from LoginService.
' Family clinic child lists go through the supplied translator service each way.
Imports TALMEBEX.Infrastructure.Library
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.LoginController.Services

Namespace EntityTranslators

    ''' <summary>
    ''' The base type takes the business type first and the service type second, matching the two
    ''' overrides below.
    ''' </summary>
    Public Class ClinicTranslator
        Inherits EntityMapperTranslator(Of cClinic, Clinic)

#Region "Declarations"

        ''' <summary>
        ''' Staff id written into the audit fields. It stays Guid.Empty after the parameterless
        ''' constructor, which makes GetStfpID ask LoginService instead.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' Maps staff ids to user names. It is Nothing until the first GetUserName call, and once
        ''' filled it is reused for the rest of this translator's life.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

#End Region

#Region "Constructor"

        Public Sub New()
            MyBase.New()

        End Sub
        ''' <summary>
        ''' Passing both values lets translation run without LoginService calls; passing Nothing for
        ''' users defers the lookup to the first GetUserName call.
        ''' </summary>
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            MyBase.New()
            _stfpId = stfpId
            _users = users
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Setting this before BusinessToService changes which id is stamped on the records it
        ''' marks as inserted or modified.
        ''' </summary>
        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(ByVal value As Guid)
                _stfpId = value
            End Set
        End Property
#End Region

#Region "Methods"

        ''' <summary>
        ''' The fetched id is not stored back in _stfpId. With an empty _stfpId, one new record
        ''' triggers two LoginService calls, one for the insert stamp and one for the modify stamp.
        ''' </summary>
        Private Function GetStfpID() As Guid

            Dim Stfp As Guid = Guid.Empty
            Dim svc As ILoginService

            ' In Visual Basic, Nothing for a Guid is Guid.Empty, so both tests catch the same
            ' default value.
            If (_stfpId.Equals(Nothing) OrElse _stfpId.Equals(Guid.Empty)) Then
                ' get the stfp_id from the login service
                svc = New LoginService()
                Stfp = svc.GetStfpID()
            Else
                Stfp = _stfpId
            End If

            Return Stfp

        End Function

        ''' <summary>
        ''' Returns the name for a staff id, or an empty string when the id is unknown or no lookup
        ''' could be obtained.
        ''' </summary>
        Private Function GetUserName(ByVal id As Guid) As String

            Dim name As String = String.Empty
            Dim svc As ILoginService

            ' Get lookup of user ids to user names
            If _users Is Nothing Then
                ' The fetch happens only while _users is Nothing. If the service itself returns
                ' Nothing, the next call fetches again.
                svc = New LoginService()
                _users = svc.GetUserNames()
            End If

            ' The Nothing check covers a service that returned no lookup, so the method falls back
            ' to the empty string instead of failing.
            If (Not _users Is Nothing AndAlso _users.ContainsKey(id)) Then
                name = _users(id)
            End If

            Return name

        End Function
#End Region

#Region "EntityMapperTranslator Implementation"

        ''' <summary>
        ''' Builds the entity from the edited business object. Most fields are copied straight
        ''' across; the audit fields and the three dates follow the rules below, and the child lists
        ''' are translated last.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService,
                                                       ByVal value As cClinic) As Clinic
            Dim entity As New Clinic

            entity.isNew = value.isNew
            entity.isChanged = value.isChanged
            entity.ID = value.ID
            entity.LA_ID = value.LA_ID
            entity.FFClinicID = value.FFClinicID
            entity.FFLocalAgencyID = value.FFLocalAgencyID
            entity.Name = value.Name
            entity.EmailAddress = value.EmailAddress
            entity.FaxAreaCode = value.FaxAreaCode
            entity.FaxPhoneNumber = value.FaxPhoneNumber
            entity.AttentionNm = value.AttentionNm
            entity.DisconnectedClinicIn = value.DisconnectedClinicIn
            entity.InventoryPointIn = value.InventoryPointIn
            entity.AutoDialerIn = value.AutoDialerIn
            entity.ADMissedApptIn = value.ADMissedApptIn
            entity.ADFutureApptIn = value.ADFutureApptIn
            entity.ADDaysNr = value.ADDaysNr
            entity.ScalesUsedCd = value.ScalesUsedCd
            entity.AltitudeCd = value.AltitudeCd
            entity.PhysicalStreetAddrLine1 = value.PhysicalStreetAddrLine1
            entity.PhysicalStreetAddrLine2 = value.PhysicalStreetAddrLine2
            entity.PhysicalSuite = value.PhysicalSuite
            entity.PhysicalCity = value.PhysicalCity
            entity.PhysicalState = value.PhysicalState
            entity.PhysicalZipCode = value.PhysicalZipCode
            entity.PhysicalZipPlus4 = value.PhysicalZipPlus4
            entity.PhysicalCountyNm = value.PhysicalCountyNm
            entity.NDTComputerNm = value.NDTComputerNm
            entity.NDTInstanceNm = value.NDTInstanceNm
            entity.AllowLogonIn = value.AllowLogonIn
            ' Audit stamping by flag: when isNew is True, both the insert and modify pairs get
            ' GetStfpID and the current UTC time. When only isChanged is True, the insert pair is
            ' kept and the modify pair is stamped. When both flags are False, all four audit
            ' values are copied unchanged.
            If value.isNew Then
                entity.InsertStfpID = GetStfpID()
            Else
                entity.InsertStfpID = value.InsertStfpID
            End If
            If value.isNew Then
                ' UTC is used here because ServiceToBusiness treats service dates as UTC and calls
                ' ToLocalTime on them.
                entity.InsertDt = DateTime.UtcNow
            Else
                entity.InsertDt = value.InsertDt
            End If
            ' Or evaluates both operands, but both are plain Boolean reads, so the result matches
            ' OrElse.
            If value.isChanged Or value.isNew Then
                entity.ModifyStfpID = GetStfpID()
            Else
                entity.ModifyStfpID = value.ModifyStfpID
            End If
            If value.isChanged Or value.isNew Then
                entity.ModifyDt = DateTime.UtcNow
            Else
                entity.ModifyDt = value.ModifyDt
            End If
            entity.ScheduleIntervalNr = value.ScheduleIntervalNr
            entity.FiIssuedNr = value.FiIssuedNr
            entity.SeparateSnapshotIn = value.SeparateSnapshotIn
            entity.AuthorizationKey = value.AuthorizationKey
            entity.PhoneAreaCode = value.PhoneAreaCode
            entity.PhoneNr = value.PhoneNr
            entity.PhoneExt = value.PhoneExt
            ' The service value kept at load is sent back unchanged when its local form still
            ' equals the edited value, so an unedited date goes back exactly as it was stored.
            ' Otherwise the edited local value is sent, converted to UTC.
            If value.StatusEffectiveDtAsSaved.ToLocalTime().Equals(value.StatusEffectiveDt) Then
                entity.StatusEffectiveDt = value.StatusEffectiveDtAsSaved
            Else
                entity.StatusEffectiveDt = value.StatusEffectiveDt.ToUniversalTime()
            End If
            ' The nullable version of the rule above keeps the stored value when both dates are
            ' present and match, or when both are absent. If the user clears a loaded end date,
            ' StatusEndDt is Nothing while the saved value is not, so the Else branch runs and ?.
            ' yields Nothing. If a date is added where none was saved, it goes out converted to
            ' UTC.
            If ((value.StatusEndDt.HasValue AndAlso value.StatusEndDtAsSaved.HasValue _
                 AndAlso value.StatusEndDtAsSaved.Value.ToLocalTime().Equals(value.StatusEndDt.Value)) _
                OrElse (Not value.StatusEndDt.HasValue AndAlso Not value.StatusEndDtAsSaved.HasValue)) Then
                entity.StatusEndDt = value.StatusEndDtAsSaved
            Else
                entity.StatusEndDt = value.StatusEndDt?.ToUniversalTime()
            End If
            ' Same rule as the end date: an untouched sync date goes back as stored, and an added,
            ' changed or cleared one takes the Else branch.
            If ((value.NDTLastSyncDate.HasValue AndAlso value.NDTLastSyncDateAsSaved.HasValue _
                 AndAlso value.NDTLastSyncDateAsSaved.Value.ToLocalTime().Equals(value.NDTLastSyncDate.Value)) _
                OrElse (Not value.NDTLastSyncDate.HasValue AndAlso Not value.NDTLastSyncDateAsSaved.HasValue)) Then
                entity.NDTLastSyncDate = value.NDTLastSyncDateAsSaved
            Else
                entity.NDTLastSyncDate = value.NDTLastSyncDate?.ToUniversalTime()
            End If
            ' Both the current and the deleted family clinic lists are sent. ToArray is called on
            ' each, so neither list may be Nothing.
            entity.FamilyClinicList = service.Translate(Of FamilyClinic())(value.cFamilyClinicList.ToArray())
            entity.FamilyClinicDeletedList = service.Translate(Of FamilyClinic())(value.cFamilyClinicDeletedList.ToArray())

            Return entity

        End Function

        ''' <summary>
        ''' Builds a fresh business object from the service entity. Each field is stored and
        ''' immediately recorded in OriginalValues under its property name, so the snapshot matches
        ''' what was loaded.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService,
                                                       ByVal value As Clinic) As cClinic

            Dim entity As New cClinic
            Dim newFamilyClinicList() As cFamilyClinic
            Dim newFamilyClinicDeletedList() As cFamilyClinic

            ' Clearing first leaves OriginalValues holding only the values added during this load.
            entity.OriginalValues.Clear()
            entity.ID = value.ID
            entity.OriginalValues.Add("ID", entity.ID)
            entity.LA_ID = value.LA_ID
            entity.OriginalValues.Add("LA_ID", entity.LA_ID)
            entity.FFClinicID = value.FFClinicID
            entity.OriginalValues.Add("FFClinicID", entity.FFClinicID)
            entity.FFLocalAgencyID = value.FFLocalAgencyID
            entity.OriginalValues.Add("FFLocalAgencyID", entity.FFLocalAgencyID)
            entity.Name = value.Name
            entity.OriginalValues.Add("Name", entity.Name)
            entity.EmailAddress = value.EmailAddress
            entity.OriginalValues.Add("EmailAddress", entity.EmailAddress)
            entity.FaxAreaCode = value.FaxAreaCode
            entity.OriginalValues.Add("FaxAreaCode", entity.FaxAreaCode)
            entity.FaxPhoneNumber = value.FaxPhoneNumber
            entity.OriginalValues.Add("FaxPhoneNumber", entity.FaxPhoneNumber)
            entity.AttentionNm = value.AttentionNm
            entity.OriginalValues.Add("AttentionNm", entity.AttentionNm)
            entity.DisconnectedClinicIn = value.DisconnectedClinicIn
            entity.OriginalValues.Add("DisconnectedClinicIn", entity.DisconnectedClinicIn)
            entity.InventoryPointIn = value.InventoryPointIn
            entity.OriginalValues.Add("InventoryPointIn", entity.InventoryPointIn)
            entity.AutoDialerIn = value.AutoDialerIn
            entity.OriginalValues.Add("AutoDialerIn", entity.AutoDialerIn)
            entity.ADMissedApptIn = value.ADMissedApptIn
            entity.OriginalValues.Add("ADMissedApptIn", entity.ADMissedApptIn)
            entity.ADFutureApptIn = value.ADFutureApptIn
            entity.OriginalValues.Add("ADFutureApptIn", entity.ADFutureApptIn)
            entity.ADDaysNr = value.ADDaysNr
            entity.OriginalValues.Add("ADDaysNr", entity.ADDaysNr)
            entity.ScalesUsedCd = value.ScalesUsedCd
            entity.OriginalValues.Add("ScalesUsedCd", entity.ScalesUsedCd)
            entity.AltitudeCd = value.AltitudeCd
            entity.OriginalValues.Add("AltitudeCd", entity.AltitudeCd)
            entity.PhysicalStreetAddrLine1 = value.PhysicalStreetAddrLine1
            entity.OriginalValues.Add("PhysicalStreetAddrLine1", entity.PhysicalStreetAddrLine1)
            entity.PhysicalStreetAddrLine2 = value.PhysicalStreetAddrLine2
            entity.OriginalValues.Add("PhysicalStreetAddrLine2", entity.PhysicalStreetAddrLine2)
            entity.PhysicalSuite = value.PhysicalSuite
            entity.OriginalValues.Add("PhysicalSuite", entity.PhysicalSuite)
            entity.PhysicalCity = value.PhysicalCity
            entity.OriginalValues.Add("PhysicalCity", entity.PhysicalCity)
            entity.PhysicalState = value.PhysicalState
            entity.OriginalValues.Add("PhysicalState", entity.PhysicalState)
            entity.PhysicalZipCode = value.PhysicalZipCode
            entity.OriginalValues.Add("PhysicalZipCode", entity.PhysicalZipCode)
            entity.PhysicalZipPlus4 = value.PhysicalZipPlus4
            entity.OriginalValues.Add("PhysicalZipPlus4", entity.PhysicalZipPlus4)
            entity.PhysicalCountyNm = value.PhysicalCountyNm
            entity.OriginalValues.Add("PhysicalCountyNm", entity.PhysicalCountyNm)
            entity.NDTComputerNm = value.NDTComputerNm
            entity.OriginalValues.Add("NDTComputerNm", entity.NDTComputerNm)
            entity.NDTInstanceNm = value.NDTInstanceNm
            entity.OriginalValues.Add("NDTInstanceNm", entity.NDTInstanceNm)
            entity.AllowLogonIn = value.AllowLogonIn
            entity.OriginalValues.Add("AllowLogonIn", entity.AllowLogonIn)
            entity.InsertStfpID = value.InsertStfpID
            entity.OriginalValues.Add("InsertStfpID", entity.InsertStfpID)
            entity.InsertDt = value.InsertDt
            entity.OriginalValues.Add("InsertDt", entity.InsertDt)
            ' The local display copies of the audit dates are not recorded in OriginalValues; only
            ' the stored UTC values are.
            entity.LocalInsertDt = value.InsertDt.ToLocalTime()
            entity.ModifyStfpID = value.ModifyStfpID
            entity.OriginalValues.Add("ModifyStfpID", entity.ModifyStfpID)
            ' This may trigger the one-time LoginService lookup. It gives an empty string when the
            ' modifying staff id is not in the lookup.
            entity.ModifiedUserName = GetUserName(value.ModifyStfpID)
            entity.ModifyDt = value.ModifyDt
            entity.OriginalValues.Add("ModifyDt", entity.ModifyDt)
            ' ModifiedDate is formatted from the UTC value and LocalModifiedDate from the local
            ' one, so they can show different days. For example, in a zone five hours behind UTC,
            ' a ModifyDt of 02:00 UTC is 21:00 local on the previous day. In a .NET format string
            ' the "/" is replaced by the current culture's date separator.
            entity.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
            entity.LocalModifiedDt = value.ModifyDt.ToLocalTime()
            entity.LocalModifiedDate = value.ModifyDt.ToLocalTime().ToString("MM/dd/yyyy")
            entity.ScheduleIntervalNr = value.ScheduleIntervalNr
            entity.OriginalValues.Add("ScheduleIntervalNr", entity.ScheduleIntervalNr)
            entity.FiIssuedNr = value.FiIssuedNr
            entity.OriginalValues.Add("FiIssuedNr", entity.FiIssuedNr)
            entity.SeparateSnapshotIn = value.SeparateSnapshotIn
            entity.OriginalValues.Add("SeparateSnapshotIn", entity.SeparateSnapshotIn)
            entity.AuthorizationKey = value.AuthorizationKey
            entity.OriginalValues.Add("AuthorizationKey", entity.AuthorizationKey)
            entity.PhoneAreaCode = value.PhoneAreaCode
            entity.OriginalValues.Add("PhoneAreaCode", entity.PhoneAreaCode)
            entity.PhoneNr = value.PhoneNr
            entity.OriginalValues.Add("PhoneNr", entity.PhoneNr)
            entity.PhoneExt = value.PhoneExt
            entity.OriginalValues.Add("PhoneExt", entity.PhoneExt)
            ' The screen works with local time. AsSaved keeps the service value unchanged so that
            ' BusinessToService can tell whether the user edited it.
            entity.StatusEffectiveDt = value.StatusEffectiveDt.ToLocalTime()
            entity.StatusEffectiveDtAsSaved = value.StatusEffectiveDt
            ' The date part is taken from the local value, the day the screen shows.
            entity.StatusEffectiveDtDate = entity.StatusEffectiveDt.Date
            entity.OriginalValues.Add("StatusEffectiveDt", entity.StatusEffectiveDt)
            ' With no end date, the local value, the saved value and the date part all stay
            ' Nothing. Later, in BusinessToService, this matches the both-absent case and sends
            ' Nothing back.
            If value.StatusEndDt.HasValue Then
                entity.StatusEndDt = value.StatusEndDt.Value.ToLocalTime()
                entity.StatusEndDtAsSaved = value.StatusEndDt
                entity.StatusEndDtDate = entity.StatusEndDt.Value.Date
            Else
                entity.StatusEndDt = value.StatusEndDt
                entity.StatusEndDtAsSaved = value.StatusEndDt
                entity.StatusEndDtDate = Nothing
            End If
            ' The value recorded here is the local-time form, not the UTC value from the service.
            entity.OriginalValues.Add("StatusEndDt", entity.StatusEndDt)
            ' Same handling as the end date: local value, unconverted copy and date part, or
            ' Nothing for all three.
            If value.NDTLastSyncDate.HasValue Then
                entity.NDTLastSyncDate = value.NDTLastSyncDate.Value.ToLocalTime()
                entity.NDTLastSyncDateAsSaved = value.NDTLastSyncDate
                entity.NDTLastSyncDateDate = entity.NDTLastSyncDate.Value.Date
            Else
                entity.NDTLastSyncDate = value.NDTLastSyncDate
                entity.NDTLastSyncDateAsSaved = value.NDTLastSyncDate
                entity.NDTLastSyncDateDate = Nothing
            End If
            entity.OriginalValues.Add("NDTLastSyncDate", entity.NDTLastSyncDate)
            ' Child arrays are translated through the same service and wrapped in ClientList
            ' objects, which BusinessToService later turns back into arrays with ToArray.
            newFamilyClinicList = service.Translate(Of cFamilyClinic())(value.FamilyClinicList)
            entity.cFamilyClinicList = New ClientList(Of cFamilyClinic)(newFamilyClinicList)
            newFamilyClinicDeletedList = service.Translate(Of cFamilyClinic())(value.FamilyClinicDeletedList)
            entity.cFamilyClinicDeletedList = New ClientList(Of cFamilyClinic)(newFamilyClinicDeletedList)

            Return entity
        End Function

#End Region

    End Class

End Namespace
