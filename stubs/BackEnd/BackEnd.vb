' Stand-in for the program's back-end servers (system admin proxy, local agencies, code tables,
' error messages, security and login), which can't be had here. Each service does its work over
' the data file BackEndData.xml, copied next to the program.
Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.LoginController.Interface.Services

Namespace TALMEBEX.BackEnd

    Friend Module BackEndData
        Private _document As XDocument

        ''' <summary>
        ''' The data file's root element, read once.
        ''' </summary>
        Public ReadOnly Property Data() As XElement
            Get
                If _document Is Nothing Then _document = XDocument.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BackEndData.xml"))
                Return _document.Root
            End Get
        End Property
    End Module

End Namespace

Namespace TALMEBEX.SystemAdminProxyService

    ''' <summary>
    ''' Stand-in for the system admin service: the stored clinics that match every criterion given.
    ''' </summary>
    Public Class SystemAdminProxy
        Implements ISystemAdminProxyService

        Public Function SearchClinic(ByVal clinicID As Integer?, ByVal clinicName As String, ByVal agencyID As Short?, ByVal status As String) As ClinicSearchResultsDatasetEntity Implements ISystemAdminProxyService.SearchClinic
            Dim rows = From clinic In BackEnd.Data.Elements("LocalAgency").Elements("Clinic")
                       Let row = New ClinicSearch With {
                           .ID = CType(clinic.Attribute("ID"), Guid),
                           .FFClinicID = CInt(clinic.Attribute("FFClinicID")),
                           .FFLocalAgencyID = CShort(CInt(clinic.Parent.Attribute("FFLocalAgencyID"))),
                           .Name = CStr(clinic.Attribute("Name")),
                           .StatusEffectiveDt = CType(clinic.Attribute("StatusEffectiveDt"), Date),
                           .StatusEndDt = CType(clinic.Attribute("StatusEndDt"), Date?)}
                       Where (Not clinicID.HasValue OrElse row.FFClinicID = clinicID.Value) _
                           AndAlso (String.IsNullOrEmpty(clinicName) OrElse row.Name.IndexOf(clinicName, StringComparison.OrdinalIgnoreCase) >= 0) _
                           AndAlso (Not agencyID.HasValue OrElse row.FFLocalAgencyID = agencyID.Value)
                       Select row
            Return New ClinicSearchResultsDatasetEntity With {.ClinicSearchList = rows.ToArray()}
        End Function
    End Class

End Namespace

Namespace TALMEBEX.LAClinicCountiesController.Services

    ''' <summary>
    ''' Stand-in for the local agency service: the stored agencies with their clinics, in the
    ''' screen form that the registered translators make.
    ''' </summary>
    Public Class LocalAgencyService
        <ServiceDependency()> _
        Public Property Translator() As IEntityTranslatorService

        Public Function GetAllLocalAgencies(ByVal addBlank As Boolean) As cLocalAgenciesEntity
            Dim agencies As New LocalAgenciesEntity With {.LocalAgencyList = BackEnd.Data.Elements("LocalAgency").Select(AddressOf ReadAgency).ToArray()}
            Dim entity As cLocalAgenciesEntity = Translator.Translate(Of cLocalAgenciesEntity)(agencies)
            If addBlank Then entity.cLocalAgencyList.Insert(0, New cLocalAgency With {.Name = String.Empty})
            Return entity
        End Function

        Private Shared Function ReadAgency(ByVal agency As XElement) As LocalAgency
            Dim result As New LocalAgency With {
                .ID = CType(agency.Attribute("ID"), Guid),
                .FFLocalAgencyID = CShort(CInt(agency.Attribute("FFLocalAgencyID"))),
                .Name = CStr(agency.Attribute("Name")),
                .City = CStr(agency.Attribute("City")),
                .State = CStr(agency.Attribute("State")),
                .Status = CStr(agency.Attribute("Status")),
                .InsertDt = CType(agency.Attribute("InsertDt"), Date),
                .ModifyStfpID = CType(agency.Attribute("ModifyStfpID"), Guid),
                .ModifyDt = CType(agency.Attribute("ModifyDt"), Date)}
            result.ClinicListList = agency.Elements("Clinic").Select(Function(clinic) New ClinicList With {
                .ID = CType(clinic.Attribute("ID"), Guid),
                .LA_ID = result.ID,
                .FFClinicID = CInt(clinic.Attribute("FFClinicID")),
                .FFLocalAgencyID = result.FFLocalAgencyID,
                .Name = CStr(clinic.Attribute("Name")),
                .LocalAgencyName = result.Name,
                .StatusEffectiveDt = CType(clinic.Attribute("StatusEffectiveDt"), Date),
                .StatusEndDt = CType(clinic.Attribute("StatusEndDt"), Date?)}).ToArray()
            Return result
        End Function
    End Class

End Namespace

Namespace TALMEBEX.CodeController.Services

    ''' <summary>
    ''' Stand-in for the code table service.
    ''' </summary>
    Public Class CodeService
        ''' <summary>
        ''' The codes of a code table; with addBlank an empty code comes first.
        ''' </summary>
        Public Function GetCodeList(ByVal codeId As Integer, ByVal addBlank As Boolean) As cCodeType
            Dim result As New cCodeType()
            If addBlank Then result.cCodeList.Add(New cCode())
            result.cCodeList.AddRange(From code In BackEnd.Data.Elements("CodeType").Where(Function(t) CInt(t.Attribute("CodeID")) = codeId).Elements("Code")
                                      Select New cCode With {.AssignedCd = CStr(code.Attribute("AssignedCd")), .LongDc = CStr(code.Attribute("LongDc")), .Status = CStr(code.Attribute("Status"))})
            Return result
        End Function

        Public Function GetCodeDescription(ByVal codeId As Integer, ByVal cdValue As String) As String
            Return GetCodeList(codeId, False)(cdValue)
        End Function
    End Class

End Namespace

Namespace TALMEBEX.ErrorMessageController.Services

    ''' <summary>
    ''' Stand-in for the error message service.
    ''' </summary>
    Public Class ErrorMessageService
        Implements IErrorMessageService

        Public Function GetErrorMessage(ByVal errorId As Integer) As cErrorMessage Implements IErrorMessageService.GetErrorMessage
            Dim stored As XElement = BackEnd.Data.Elements("ErrorMessage").Single(Function(m) CInt(m.Attribute("ID")) = errorId)
            Return New cErrorMessage With {.PublicErrorDc = CStr(stored.Attribute("Text"))}
        End Function
    End Class

End Namespace

Namespace TALMEBEX.SecurityController.Services

    ''' <summary>
    ''' Stand-in for the sign-in server's permissions: access exactly to the signed-in user's units.
    ''' </summary>
    Public Class SecurityService
        Implements ISecurityService

        Public Function GetUnitPermission(ByVal unitName As String) As IUnitAccess Implements ISecurityService.GetUnitPermission
            Return New UnitAccess(BackEnd.Data.Element("SignedIn").Elements("Unit").Any(Function(u) CStr(u.Attribute("Name")) = unitName))
        End Function

        Private Class UnitAccess
            Implements IUnitAccess

            Public Sub New(ByVal canAccess As Boolean)
                Me.CanAccess = canAccess
            End Sub

            Public ReadOnly Property CanAccess() As Boolean Implements IUnitAccess.CanAccess
        End Class
    End Class

End Namespace

Namespace TALMEBEX.LoginController.Services

    ''' <summary>
    ''' Stand-in for the login service: the signed-in user, the stored users and this run's session.
    ''' </summary>
    Public Class LoginService
        Implements ILoginService

        Private Shared ReadOnly _sessionId As Guid = Guid.NewGuid()

        Public Function GetStfpID() As Guid Implements ILoginService.GetStfpID
            Return CType(BackEnd.Data.Element("SignedIn").Attribute("StfpID"), Guid)
        End Function

        Public Function GetUserNames() As Dictionary(Of Guid, String) Implements ILoginService.GetUserNames
            Return BackEnd.Data.Elements("User").ToDictionary(Function(u) CType(u.Attribute("StfpID"), Guid), Function(u) CStr(u.Attribute("Name")))
        End Function

        Public Function GetSessionID() As Guid Implements ILoginService.GetSessionID
            Return _sessionId
        End Function
    End Class

End Namespace
