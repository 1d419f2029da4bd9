Imports TALMEBEX.Services.Base.BusinessObjects

Namespace TALMEBEX.Services.Base.BusinessObjects

    ''' <summary>
    ''' Base of the service objects: tells the service how to store the record.
    ''' </summary>
    Public Class BusinessObject
        ''' <summary>
        ''' Both flags default to False on a new object; the screen entities carry flags of the same
        ''' names through BusinessEntity.
        ''' </summary>
        Public Property isNew() As Boolean
        Public Property isChanged() As Boolean
    End Class

End Namespace

Namespace TALMEBEX.Services.SystemAdministration.BusinessObjects

    ' Dates are in UTC in the service objects.

    Public Class ClinicSearch
        Inherits BusinessObject
        ''' <summary>
        ''' A subset of the ClinicList fields with no AsSaved or Date companions, so each date
        ''' appears once.
        ''' </summary>
        Public Property ID() As Guid
        Public Property FFClinicID() As Integer
        Public Property FFLocalAgencyID() As Short
        Public Property Name() As String
        ''' <summary>
        ''' Holds Date.MinValue when unset, since Date is a value type.
        ''' </summary>
        Public Property StatusEffectiveDt() As Date
        ''' <summary>
        ''' Nullable, so Nothing is a legal end date, unlike StatusEffectiveDt.
        ''' </summary>
        Public Property StatusEndDt() As Date?
    End Class

    ''' <summary>
    ''' Flat clinic row used inside LocalAgency.ClinicListList; every member here has a same-named
    ''' member in cClinicList.
    ''' </summary>
    Public Class ClinicList
        Inherits BusinessObject
        Public Property ID() As Guid
        Public Property LA_ID() As Guid
        Public Property FFClinicID() As Integer
        Public Property FFLocalAgencyID() As Short
        Public Property Name() As String
        Public Property LocalAgencyName() As String
        Public Property DisconnectedClinicIn() As Boolean
        Public Property NDTComputerNm() As String
        Public Property NDTInstanceNm() As String
        Public Property InventoryPointIn() As Boolean
        Public Property ScalesUsedCd() As String
        Public Property AltitudeCd() As String
        Public Property FiIssuedNr() As Integer
        Public Property SeparateSnapshotIn() As Boolean
        Public Property AutoDialerIn() As Boolean
        Public Property AllowLogonIn() As Boolean
        Public Property ScheduleIntervalNr() As Integer
        Public Property StatusEffectiveDt() As Date
        Public Property StatusEndDt() As Date?
    End Class

    ''' <summary>
    ''' Every scalar member here has a same-named member in cClinic; the child lists differ by the c
    ''' prefix and in type, arrays here against ClientLists there.
    ''' </summary>
    Public Class Clinic
        Inherits BusinessObject
        Public Property ID() As Guid
        Public Property LA_ID() As Guid
        Public Property FFClinicID() As Integer
        Public Property FFLocalAgencyID() As Short
        Public Property Name() As String
        Public Property EmailAddress() As String
        Public Property FaxAreaCode() As String
        Public Property FaxPhoneNumber() As String
        Public Property AttentionNm() As String
        Public Property DisconnectedClinicIn() As Boolean
        Public Property InventoryPointIn() As Boolean
        Public Property AutoDialerIn() As Boolean
        Public Property ADMissedApptIn() As Boolean
        Public Property ADFutureApptIn() As Boolean
        Public Property ADDaysNr() As Integer
        Public Property ScalesUsedCd() As String
        Public Property AltitudeCd() As String
        Public Property PhysicalStreetAddrLine1() As String
        Public Property PhysicalStreetAddrLine2() As String
        Public Property PhysicalSuite() As String
        Public Property PhysicalCity() As String
        Public Property PhysicalState() As String
        Public Property PhysicalZipCode() As String
        Public Property PhysicalZipPlus4() As String
        Public Property PhysicalCountyNm() As String
        Public Property NDTComputerNm() As String
        Public Property NDTInstanceNm() As String
        Public Property AllowLogonIn() As Boolean
        ''' <summary>
        ''' The insert and modify stamps are a Guid plus a Date each, with no user name or string
        ''' form.
        ''' </summary>
        Public Property InsertStfpID() As Guid
        Public Property InsertDt() As Date
        Public Property ModifyStfpID() As Guid
        Public Property ModifyDt() As Date
        Public Property ScheduleIntervalNr() As Integer
        Public Property FiIssuedNr() As Integer
        Public Property SeparateSnapshotIn() As Boolean
        Public Property AuthorizationKey() As String
        Public Property PhoneAreaCode() As String
        Public Property PhoneNr() As String
        Public Property PhoneExt() As String
        Public Property StatusEffectiveDt() As Date
        Public Property StatusEndDt() As Date?
        ''' <summary>
        ''' Nullable, like StatusEndDt; the other dates are plain Date values.
        ''' </summary>
        Public Property NDTLastSyncDate() As Date?
        ''' <summary>
        ''' Both child arrays start empty rather than Nothing; EntityTranslatorService's array
        ''' branch needs both an array target and an array source, so a ClientList(Of cFamilyClinic)
        ''' does not go through it.
        ''' </summary>
        Public Property FamilyClinicList() As FamilyClinic() = New FamilyClinic() {}
        Public Property FamilyClinicDeletedList() As FamilyClinic() = New FamilyClinic() {}
    End Class

    ''' <summary>
    ''' cFamilyClinic has every field here and adds the Local dates, ModifiedUserName, the string
    ''' dates and the AsSaved and Date companions.
    ''' </summary>
    Public Class FamilyClinic
        Inherits BusinessObject
        Public Property ID() As Guid
        Public Property Cln_ID() As Guid
        Public Property BFam_ID() As Guid
        Public Property InsertStfpID() As Guid
        Public Property InsertDt() As Date
        Public Property ModifyStfpID() As Guid
        Public Property ModifyDt() As Date
        Public Property EffectiveDt() As Date
        ''' <summary>
        ''' Nullable end date, while EffectiveDt is always a value.
        ''' </summary>
        Public Property EndDt() As Date?
    End Class

    ''' <summary>
    ''' Agency record carrying its clinics as ClinicList rows; Status is a String here, with no
    ''' status dates.
    ''' </summary>
    Public Class LocalAgency
        Inherits BusinessObject
        Public Property ID() As Guid
        Public Property FFLocalAgencyID() As Short
        Public Property ContactTitle() As String
        Public Property Name() As String
        Public Property RetailCoordinator() As String
        Public Property EmailAddress() As String
        Public Property BusinessAreaCode() As String
        Public Property BusinessPhoneNr() As String
        Public Property BusinessPhoneExt() As String
        Public Property FaxAreaCode() As String
        Public Property FaxPhoneNumber() As String
        Public Property ContactNm() As String
        Public Property BFPCIn() As Boolean
        Public Property AttentionNm() As String
        Public Property StreetAddrLine1() As String
        Public Property StreetAddrLine2() As String
        Public Property POBox() As String
        Public Property Suite() As String
        Public Property City() As String
        Public Property State() As String
        Public Property ZipCode() As String
        Public Property ZipPlus4() As String
        Public Property CountyNm() As String
        Public Property Status() As String
        Public Property InsertStfpID() As Guid
        Public Property InsertDt() As Date
        Public Property ModifyStfpID() As Guid
        Public Property ModifyDt() As Date
        ''' <summary>
        ''' Arrays that start empty; the screen side holds the same rows in cClinicListList and
        ''' cClinicListDeletedList.
        ''' </summary>
        Public Property ClinicListList() As ClinicList() = New ClinicList() {}
        Public Property ClinicListDeletedList() As ClinicList() = New ClinicList() {}
    End Class

    ''' <summary>
    ''' Returned by ISystemAdminProxyService.SearchClinic; unlike its screen form, it has a
    ''' SessionID and no filter list.
    ''' </summary>
    Public Class ClinicSearchResultsDatasetEntity
        ''' <summary>
        ''' A Guid, the type ILoginService.GetSessionID returns; nothing in these classes sets it,
        ''' so it stays Guid.Empty until assigned.
        ''' </summary>
        Public Property SessionID() As Guid
        Public Property ClinicSearchList() As ClinicSearch() = New ClinicSearch() {}
        Public Property ClinicSearchDeletedList() As ClinicSearch() = New ClinicSearch() {}
        ''' <summary>
        ''' Starts as an empty array, so a result with no messages has Length 0 rather than being
        ''' Nothing.
        ''' </summary>
        Public Property ServiceMessages() As String() = New String() {}
    End Class

    ''' <summary>
    ''' Bulk form of Clinic records, with active and deleted rows in separate arrays and the same
    ''' SessionID and message members as the search result.
    ''' </summary>
    Public Class ClinicsDatasetEntity
        Public Property SessionID() As Guid
        Public Property ClinicList() As Clinic() = New Clinic() {}
        Public Property ClinicDeletedList() As Clinic() = New Clinic() {}
        Public Property ServiceMessages() As String() = New String() {}
    End Class

    ''' <summary>
    ''' Same shape for LocalAgency records; each agency nests its own clinic arrays.
    ''' </summary>
    Public Class LocalAgenciesEntity
        Public Property SessionID() As Guid
        Public Property LocalAgencyList() As LocalAgency() = New LocalAgency() {}
        Public Property LocalAgencyDeletedList() As LocalAgency() = New LocalAgency() {}
        Public Property ServiceMessages() As String() = New String() {}
    End Class

End Namespace
