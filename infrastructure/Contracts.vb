Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects

Namespace TALMEBEX.CodeController.Interface.BusinessEntities

    ''' <summary>
    ''' Plain carrier for one code row; all three strings start as String.Empty, so a fresh instance
    ''' never holds Nothing.
    ''' </summary>
    Public Class cCode
        Public Property AssignedCd() As String = String.Empty
        Public Property LongDc() As String = String.Empty
        Public Property Status() As String = String.Empty
    End Class

    ''' <summary>
    ''' The codes of one code table; me("A") gives the description of code A.
    ''' </summary>
    Public Class cCodeType
        ''' <summary>
        ''' Starts as an empty list, so the indexer below works before any codes are loaded and
        ''' returns String.Empty for every code.
        ''' </summary>
        Public Property cCodeList() As New ClientList(Of cCode)

        Default Public ReadOnly Property Item(ByVal assignedCd As String) As String
            Get
                ' A linear scan with =, which is case-sensitive under the default Option Compare
                ' Binary; when two rows share a code, the first one in list order wins.
                Dim code As cCode = cCodeList.FirstOrDefault(Function(c) c.AssignedCd = assignedCd)
                ' An unknown code yields String.Empty instead of throwing: with only codes A and B
                ' loaded, me("C") returns String.Empty.
                Return If(code Is Nothing, String.Empty, code.LongDc)
            End Get
        End Property
    End Class

End Namespace

Namespace TALMEBEX.ErrorMessageController.Interface.BusinessEntities

    Public Class cErrorMessage
        Public Property PublicErrorDc() As String
    End Class

End Namespace

Namespace TALMEBEX.ErrorMessageController.Interface.Services

    Public Interface IErrorMessageService
        ''' <summary>
        ''' A new message object on every call, so callers may format it in place.
        ''' </summary>
        Function GetErrorMessage(ByVal errorId As Integer) As BusinessEntities.cErrorMessage
    End Interface

End Namespace

Namespace TALMEBEX.SecurityController.Interface.Services

    Public Interface ISecurityService
        Function GetUnitPermission(ByVal unitName As String) As IUnitAccess
    End Interface

End Namespace

Namespace TALMEBEX.LoginController.Interface.Services

    Public Interface ILoginService
        Function GetStfpID() As Guid
        Function GetUserNames() As Dictionary(Of Guid, String)
        Function GetSessionID() As Guid
    End Interface

End Namespace

Namespace TALMEBEX.SystemAdminProxyService

    Public Interface ISystemAdminProxyService
        ''' <summary>
        ''' Returns the service-side entity with arrays, not the screen entity
        ''' cClinicSearchResultsDatasetEntity; the two nullable parameters accept Nothing.
        ''' </summary>
        Function SearchClinic(ByVal clinicID As Integer?, ByVal clinicName As String, ByVal agencyID As Short?, ByVal status As String) As ClinicSearchResultsDatasetEntity
    End Interface

End Namespace
