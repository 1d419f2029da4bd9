Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities

    ' Dates are in local time in the screen entities; the ...AsSaved members keep the service's
    ' UTC values for the return trip.

    Public Class cClinicSearch
        Inherits BusinessEntity
        ''' <summary>
        ''' Mirrors ClinicSearch field for field, plus the AsSaved and Date companions of each date;
        ''' the change flags and OriginalValues come from BusinessEntity.
        ''' </summary>
        Public Property ID() As Guid
        Public Property FFClinicID() As Integer
        Public Property FFLocalAgencyID() As Short
        Public Property Name() As String
        ''' <summary>
        ''' A non-nullable Date, so when unset it holds Date.MinValue rather than Nothing, unlike
        ''' the end date below.
        ''' </summary>
        Public Property StatusEffectiveDt() As Date
        Public Property StatusEffectiveDtAsSaved() As Date
        Public Property StatusEffectiveDtDate() As Date
        ''' <summary>
        ''' Nullable, so a row may carry no end date; its AsSaved and Date companions are nullable
        ''' to match.
        ''' </summary>
        Public Property StatusEndDt() As Date?
        Public Property StatusEndDtAsSaved() As Date?
        Public Property StatusEndDtDate() As Date?
        Public Property StatusName() As String
    End Class

    ''' <summary>
    ''' Mirrors the service object ClinicList with the same date companions; it is the row type of
    ''' cLocalAgency.cClinicListList.
    ''' </summary>
    Public Class cClinicList
        Inherits BusinessEntity
        Public Property ID() As Guid
        Public Property LA_ID() As Guid
        Public Property FFClinicID() As Integer
        Public Property FFLocalAgencyID() As Short
        Public Property Name() As String
        ''' <summary>
        ''' Has a counterpart in ClinicList but none in cClinic.
        ''' </summary>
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
        Public Property StatusEffectiveDtAsSaved() As Date
        Public Property StatusEffectiveDtDate() As Date
        Public Property StatusEndDt() As Date?
        Public Property StatusEndDtAsSaved() As Date?
        Public Property StatusEndDtDate() As Date?
    End Class

    ''' <summary>
    ''' The full clinic record; compared with the service object Clinic it adds the Local dates,
    ''' ModifiedUserName, the String forms of the dates and the AsSaved and Date companions, and it
    ''' holds its children in ClientLists rather than arrays.
    ''' </summary>
    Public Class cClinic
        Inherits BusinessEntity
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
        ''' InsertStfpID and ModifyStfpID are Guids, the type ILoginService.GetStfpID returns.
        ''' </summary>
        Public Property InsertStfpID() As Guid
        Public Property InsertDt() As Date
        Public Property LocalInsertDt() As Date
        Public Property ModifyStfpID() As Guid
        ''' <summary>
        ''' Has no counterpart in Clinic; its value is independent of ModifyStfpID, though
        ''' ILoginService.GetUserNames maps Guids of that type to names.
        ''' </summary>
        Public Property ModifiedUserName() As String
        Public Property ModifyDt() As Date
        ''' <summary>
        ''' A String held beside ModifyDt; the two are separate properties, so updating one leaves
        ''' the other as it was.
        ''' </summary>
        Public Property ModifiedDate() As String
        ''' <summary>
        ''' LocalModifiedDt and LocalModifiedDate likewise have no field in Clinic.
        ''' </summary>
        Public Property LocalModifiedDt() As Date
        Public Property LocalModifiedDate() As String
        Public Property ScheduleIntervalNr() As Integer
        Public Property FiIssuedNr() As Integer
        Public Property SeparateSnapshotIn() As Boolean
        Public Property AuthorizationKey() As String
        Public Property PhoneAreaCode() As String
        Public Property PhoneNr() As String
        Public Property PhoneExt() As String
        Public Property StatusEffectiveDt() As Date
        Public Property StatusEffectiveDtAsSaved() As Date
        Public Property StatusEffectiveDtDate() As Date
        Public Property StatusEndDt() As Date?
        Public Property StatusEndDtAsSaved() As Date?
        Public Property StatusEndDtDate() As Date?
        ''' <summary>
        ''' Apart from the companions, the only nullable date here besides the status end date, and
        ''' it has its own AsSaved and Date companions.
        ''' </summary>
        Public Property NDTLastSyncDate() As Date?
        Public Property NDTLastSyncDateAsSaved() As Date?
        Public Property NDTLastSyncDateDate() As Date?
        ''' <summary>
        ''' Both lists start empty; the deleted list is a separate collection from the active one,
        ''' matching FamilyClinicDeletedList on the service side.
        ''' </summary>
        Public Property cFamilyClinicList() As New ClientList(Of cFamilyClinic)
        Public Property cFamilyClinicDeletedList() As New ClientList(Of cFamilyClinic)
    End Class

    ''' <summary>
    ''' Child row of cClinic; unlike the other entities, its dates are EffectiveDt and EndDt without
    ''' the Status prefix.
    ''' </summary>
    Public Class cFamilyClinic
        Inherits BusinessEntity
        Public Property ID() As Guid
        Public Property Cln_ID() As Guid
        Public Property BFam_ID() As Guid
        Public Property InsertStfpID() As Guid
        Public Property InsertDt() As Date
        Public Property LocalInsertDt() As Date
        Public Property ModifyStfpID() As Guid
        Public Property ModifiedUserName() As String
        Public Property ModifyDt() As Date
        Public Property ModifiedDate() As String
        Public Property LocalModifiedDt() As Date
        Public Property LocalModifiedDate() As String
        Public Property EffectiveDt() As Date
        Public Property EffectiveDtAsSaved() As Date
        Public Property EffectiveDtDate() As Date
        ''' <summary>
        ''' Nullable like the clinic's status end date.
        ''' </summary>
        Public Property EndDt() As Date?
        Public Property EndDtAsSaved() As Date?
        Public Property EndDtDate() As Date?
    End Class

    ''' <summary>
    ''' Agency record; it carries Status as a String rather than status dates, and holds its clinics
    ''' as cClinicList rows.
    ''' </summary>
    Public Class cLocalAgency
        Inherits BusinessEntity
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
        Public Property LocalInsertDt() As Date
        Public Property ModifyStfpID() As Guid
        Public Property ModifiedUserName() As String
        Public Property ModifyDt() As Date
        Public Property ModifiedDate() As String
        Public Property LocalModifiedDt() As Date
        Public Property LocalModifiedDate() As String
        ''' <summary>
        ''' Both start as empty ClientLists, the screen form of ClinicListList and
        ''' ClinicListDeletedList.
        ''' </summary>
        Public Property cClinicListList() As New ClientList(Of cClinicList)
        Public Property cClinicListDeletedList() As New ClientList(Of cClinicList)

        ''' <summary>
        ''' "FFLocalAgencyID - Name" as the agency list shows it; blank for the blank entry.
        ''' </summary>
        Public ReadOnly Property LocalAgency_FFID_Name() As String
            Get
                ' Zero, the Short default, marks the blank entry whatever Name holds.
                If FFLocalAgencyID = 0 Then Return String.Empty
                ' FFLocalAgencyID 12 with Name North gives "12 - North"; a Name of Nothing gives
                ' "12 - ", since & treats Nothing as an empty string.
                Return FFLocalAgencyID & " - " & Name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Screen form of ClinicSearchResultsDatasetEntity without SessionID, with ClientLists in place
    ''' of arrays.
    ''' </summary>
    Public Class cClinicSearchResultsDatasetEntity
        Public Property cClinicSearchList() As New ClientList(Of cClinicSearch)
        Public Property cClinicSearchDeletedList() As New ClientList(Of cClinicSearch)
        ''' <summary>
        ''' Has no counterpart in the service object; it is a separate list, so filling it leaves
        ''' cClinicSearchList untouched.
        ''' </summary>
        Public Property FilterClinicSearchList() As New ClientList(Of cClinicSearch)
        ''' <summary>
        ''' A ClientList(Of String) where the service side has a String array.
        ''' </summary>
        Public Property cServiceMessages() As New ClientList(Of String)
    End Class

    ''' <summary>
    ''' Screen form of ClinicsDatasetEntity, again without SessionID.
    ''' </summary>
    Public Class cClinicsDatasetEntity
        Public Property cClinicList() As New ClientList(Of cClinic)
        Public Property cClinicDeletedList() As New ClientList(Of cClinic)
        Public Property cServiceMessages() As New ClientList(Of String)
    End Class

    ''' <summary>
    ''' Screen form of LocalAgenciesEntity, again without SessionID.
    ''' </summary>
    Public Class cLocalAgenciesEntity
        Public Property cLocalAgencyList() As New ClientList(Of cLocalAgency)
        Public Property cLocalAgencyDeletedList() As New ClientList(Of cLocalAgency)
        Public Property cServiceMessages() As New ClientList(Of String)
    End Class

End Namespace
