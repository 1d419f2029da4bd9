' Maps a local agency both ways between the client entity cLocalAgency and the service object
' LocalAgency, through the EntityMapperTranslator base. Going to the service, it copies the
' fields, sets the insert and modify audit stamps from the isNew and isChanged flags, and passes
' both clinic lists to the translator service. Coming back, it copies each field, records its
' loaded value in OriginalValues, and adds local-time dates, formatted dates and the modifying
' user's name. The staff id and the user-name dictionary can be given to the constructor;
' otherwise they are fetched from LoginService when first needed.
Imports System
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.LoginController.Interface.Services
Imports ClinicSearchBE = TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities
Imports ClinicSearchBO = TALMEBEX.Services.SystemAdministration.BusinessObjects


Namespace EntityTranslators

    ''' <summary>
    ''' Translator for LocalAgency entity.
    ''' </summary>
    Public Class LocalAgencyTranslator
        Inherits EntityMapperTranslator(Of ClinicSearchBE.cLocalAgency, ClinicSearchBO.LocalAgency)

        ''' <summary>
        ''' Staff id used for the audit stamps. Guid.Empty means it was not supplied, and GetStfpID
        ''' then asks LoginService instead.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' User names keyed by staff id. It is Nothing until it is supplied or loaded by
        ''' GetUserName, and once loaded this instance reuses it for later lookups.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        ''' <summary>
        ''' Leaves _stfpId as Guid.Empty and _users as Nothing, so both are resolved through
        ''' LoginService when first used.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Instantiate the transaltor
        ''' </summary>
        ''' <param name="stfpId">the Stfp Id</param>
        ''' <param name="users">A dictionary of userm names keyed by the id</param>
        ''' <remarks>When instantiated, expects social uses where user names are known up front.</remarks>
        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            Me._stfpId = stfpId
            Me._users = users
        End Sub

        ''' <summary>
        ''' Setting Guid.Empty here makes GetStfpID go back to LoginService.
        ''' </summary>
        Public Overridable Property StfpID() As Guid
            Get
                Return Me._stfpId
            End Get
            Set(ByVal value As Guid)
                Me._stfpId = value
            End Set
        End Property

        ''' <summary>
        ''' Handles retrieving the Stfp Id since direct calls to LoginService break the contract of Service and Business translation.
        ''' </summary>
        Private Function GetStfpID() As Guid
            Dim val As Guid = Guid.Empty
            Dim svc As ILoginService

            ' With no id supplied, each call builds a new LoginService and the result is not
            ' stored in _stfpId. For a new record, BusinessToService therefore asks twice: once
            ' for the insert stamp and once for the modify stamp.
            If _stfpId.Equals(Guid.Empty) OrElse _stfpId.Equals(Nothing) Then
                svc = New LoginController.Services.LoginService()
                val = svc.GetStfpID()
            Else
                val = _stfpId
            End If

            Return val
        End Function

        ''' <summary>
        ''' Handles the retrieval of the user name. Accounts for scenarios where the user name is not known up front (CICO for example)
        ''' </summary>
        ''' <param name="id">The ID of the user to return from the list</param>
        ''' <remarks>Will return an empty string if not found</remarks>
        Private Function GetUserName(ByVal id As Guid) As String
            Dim val As String = String.Empty

            Dim svc As ILoginService
            ' The dictionary is loaded on the first lookup only. If GetUserNames returns Nothing,
            ' the next call tries again.
            If _users Is Nothing Then
                svc = New LoginController.Services.LoginService()
                _users = svc.GetUserNames()
            End If

            ' Covers both a Nothing dictionary and an unknown id. For example, a ModifyStfpID
            ' missing from the dictionary gives String.Empty, so the name shows blank.
            If _users IsNot Nothing AndAlso _users.ContainsKey(id) Then
                val = _users(id)
            End If

            Return val
        End Function

        ''' <summary>
        ''' An example of a business to service translation.
        ''' </summary>
        ''' <param name="service">The EntityTranslatorService instance to use for collection translation if any.</param>
        ''' <param name="value">The business instance</param>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As ClinicSearchBE.cLocalAgency) As ClinicSearchBO.LocalAgency

            Dim bo As ClinicSearchBO.LocalAgency = New ClinicSearchBO.LocalAgency()

            bo.isNew = value.isNew
            bo.isChanged = value.isChanged
            bo.ID = value.ID
            bo.FFLocalAgencyID = value.FFLocalAgencyID
            bo.ContactTitle = value.ContactTitle
            bo.Name = value.Name
            bo.RetailCoordinator = value.RetailCoordinator
            bo.EmailAddress = value.EmailAddress
            bo.BusinessAreaCode = value.BusinessAreaCode
            bo.BusinessPhoneNr = value.BusinessPhoneNr
            bo.BusinessPhoneExt = value.BusinessPhoneExt
            bo.FaxAreaCode = value.FaxAreaCode
            bo.FaxPhoneNumber = value.FaxPhoneNumber
            bo.ContactNm = value.ContactNm
            bo.BFPCIn = value.BFPCIn
            bo.AttentionNm = value.AttentionNm
            bo.StreetAddrLine1 = value.StreetAddrLine1
            bo.StreetAddrLine2 = value.StreetAddrLine2
            bo.POBox = value.POBox
            bo.Suite = value.Suite
            bo.City = value.City
            bo.State = value.State
            bo.ZipCode = value.ZipCode
            bo.ZipPlus4 = value.ZipPlus4
            bo.CountyNm = value.CountyNm
            bo.Status = value.Status

            ' Only new records get a fresh insert stamp. Existing records keep their stored
            ' InsertStfpID and InsertDt, so an edit does not change the creator shown.
            If value.isNew Then
                bo.InsertStfpID = Me.GetStfpID()
            Else
                bo.InsertStfpID = value.InsertStfpID
            End If

            If value.isNew Then
                bo.InsertDt = DateTime.UtcNow
            Else
                bo.InsertDt = value.InsertDt
            End If

            ' The modify stamps are renewed for new or changed records. For example, isNew False
            ' with isChanged True copies the insert stamps but sets the current staff id and
            ' UtcNow for the modify stamps. With both flags False, all four stamps are copied
            ' unchanged.
            If value.isChanged Or value.isNew Then
                bo.ModifyStfpID = Me.GetStfpID()
            Else
                bo.ModifyStfpID = value.ModifyStfpID
            End If

            If value.isChanged Or value.isNew Then
                ' The stamp is taken in UTC. ServiceToBusiness turns it into local time for
                ' display.
                bo.ModifyDt = DateTime.UtcNow
            Else
                bo.ModifyDt = value.ModifyDt
            End If

            ' Both child lists go through the same translator service, which maps each cClinicList
            ' to a ClinicList. ToArray turns the ClientList into the array type the service object
            ' holds. Deleted rows travel in their own list, apart from the live ones.
            bo.ClinicListList = service.Translate(Of ClinicSearchBO.ClinicList())(value.cClinicListList.ToArray())
            bo.ClinicListDeletedList = service.Translate(Of ClinicSearchBO.ClinicList())(value.cClinicListDeletedList.ToArray())

            Return bo
        End Function

        ''' <summary>
        ''' An example of a service to business translation.
        ''' </summary>
        ''' <param name="service">The EntityTranslatorService instance to use for collection translation if any.</param>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As ClinicSearchBO.LocalAgency) As ClinicSearchBE.cLocalAgency
            Dim be As New ClinicSearchBE.cLocalAgency()

            ' OriginalValues is cleared first so it holds only the values loaded here. Each entry
            ' is keyed by its property name and added right after that property is set.
            be.OriginalValues.Clear()
            be.ID = value.ID
            be.OriginalValues.Add("ID", value.ID)
            be.FFLocalAgencyID = value.FFLocalAgencyID
            be.OriginalValues.Add("FFLocalAgencyID", value.FFLocalAgencyID)
            be.ContactTitle = value.ContactTitle
            be.OriginalValues.Add("ContactTitle", value.ContactTitle)
            be.Name = value.Name
            be.OriginalValues.Add("Name", value.Name)
            be.RetailCoordinator = value.RetailCoordinator
            be.OriginalValues.Add("RetailCoordinator", value.RetailCoordinator)
            be.EmailAddress = value.EmailAddress
            be.OriginalValues.Add("EmailAddress", value.EmailAddress)
            be.BusinessAreaCode = value.BusinessAreaCode
            be.OriginalValues.Add("BusinessAreaCode", value.BusinessAreaCode)
            be.BusinessPhoneNr = value.BusinessPhoneNr
            be.OriginalValues.Add("BusinessPhoneNr", value.BusinessPhoneNr)
            be.BusinessPhoneExt = value.BusinessPhoneExt
            be.OriginalValues.Add("BusinessPhoneExt", value.BusinessPhoneExt)
            be.FaxAreaCode = value.FaxAreaCode
            be.OriginalValues.Add("FaxAreaCode", value.FaxAreaCode)
            be.FaxPhoneNumber = value.FaxPhoneNumber
            be.OriginalValues.Add("FaxPhoneNumber", value.FaxPhoneNumber)
            be.ContactNm = value.ContactNm
            be.OriginalValues.Add("ContactNm", value.ContactNm)
            be.BFPCIn = value.BFPCIn
            be.OriginalValues.Add("BFPCIn", value.BFPCIn)
            be.AttentionNm = value.AttentionNm
            be.OriginalValues.Add("AttentionNm", value.AttentionNm)
            be.StreetAddrLine1 = value.StreetAddrLine1
            be.OriginalValues.Add("StreetAddrLine1", value.StreetAddrLine1)
            be.StreetAddrLine2 = value.StreetAddrLine2
            be.OriginalValues.Add("StreetAddrLine2", value.StreetAddrLine2)
            be.POBox = value.POBox
            be.OriginalValues.Add("POBox", value.POBox)
            be.Suite = value.Suite
            be.OriginalValues.Add("Suite", value.Suite)
            be.City = value.City
            be.OriginalValues.Add("City", value.City)
            be.State = value.State
            be.OriginalValues.Add("State", value.State)
            be.ZipCode = value.ZipCode
            be.OriginalValues.Add("ZipCode", value.ZipCode)
            be.ZipPlus4 = value.ZipPlus4
            be.OriginalValues.Add("ZipPlus4", value.ZipPlus4)
            be.CountyNm = value.CountyNm
            be.OriginalValues.Add("CountyNm", value.CountyNm)
            be.Status = value.Status
            be.OriginalValues.Add("Status", value.Status)
            be.InsertStfpID = value.InsertStfpID
            be.OriginalValues.Add("InsertStfpID", value.InsertStfpID)
            be.InsertDt = value.InsertDt
            be.OriginalValues.Add("InsertDt", value.InsertDt)
            ' InsertDt and ModifyDt are kept as stored, so BusinessToService can send them back
            ' unchanged for records that were not edited. The Local fields carry local-time
            ' copies.
            be.LocalInsertDt = value.InsertDt.ToLocalTime()
            be.ModifyStfpID = value.ModifyStfpID
            be.OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)
            ' Looking up the name may load the whole user dictionary on first use. An unknown id
            ' gives an empty name.
            be.ModifiedUserName = Me.GetUserName(value.ModifyStfpID)
            be.ModifyDt = value.ModifyDt
            be.OriginalValues.Add("ModifyDt", value.ModifyDt)
            ' ModifiedDate formats the stored time, while LocalModifiedDate formats the local one,
            ' so the two can differ by a day. For example, 02:00 UTC in a zone at UTC-5 is 21:00
            ' on the previous local day. In the custom format, "/" is replaced by the current
            ' culture's date separator.
            be.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
            be.LocalModifiedDt = value.ModifyDt.ToLocalTime()
            be.LocalModifiedDate = value.ModifyDt.ToLocalTime().ToString("MM/dd/yyyy")

            ' Both clinic lists are translated back to arrays and wrapped in ClientList, mirroring
            ' the step in BusinessToService. The deleted list stays separate from the live one.
            Dim Clinics As ClinicSearchBE.cClinicList() = service.Translate(Of ClinicSearchBE.cClinicList())(value.ClinicListList)
            be.cClinicListList = New ClientList(Of ClinicSearchBE.cClinicList)(Clinics)

            Dim deletedList As ClinicSearchBE.cClinicList() = service.Translate(Of ClinicSearchBE.cClinicList())(value.ClinicListDeletedList)
            be.cClinicListDeletedList = New ClientList(Of ClinicSearchBE.cClinicList)(deletedList)

            Return be
        End Function

    End Class
End Namespace
