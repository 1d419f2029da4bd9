' Converts clinic search records between the client business entity and the service-layer object,
' in both directions. ServiceToBusiness turns the service dates into local time, keeps the
' untouched service values in the AsSaved fields and records a snapshot in OriginalValues.
' BusinessToService compares against those AsSaved values, so a date the user did not edit goes
' back unchanged and only edited dates are converted to UTC. The stfp ID and the user-name
' dictionary can be passed to the constructor; if they are not, the private helpers get them from
' a LoginService when needed.
Option Strict On
Option Explicit On

Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities
Imports TALMEBEX.Services.Base.BusinessObjects
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.LoginController.Services

Namespace EntityTranslators

    Public Class ClinicSearchTranslator
        Inherits EntityMapperTranslator(Of cClinicSearch, TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicSearch)

#Region "   Fields  "

        ''' <summary>
        ''' Left at its default when the parameterless constructor is used, which makes GetStfpID
        ''' fall back to the login service.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' Stays Nothing until it is supplied or GetUserName first needs it; after that the same
        ''' dictionary is reused for every lookup.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

#End Region

#Region "   Constructors    "

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal stfpId As Guid, ByVal users As Dictionary(Of Guid, String))
            _stfpId = stfpId
            _users = users
        End Sub

#End Region

#Region "   Properties  "

        Public Overridable Property StfpID() As Guid
            Get
                Return _stfpId
            End Get
            Set(ByVal value As Guid)
                _stfpId = value
            End Set
        End Property

#End Region


#Region "   Private Methods  "


        ''' <summary>
        ''' Returns the configured ID if one is set. Otherwise it creates a LoginService on every
        ''' call, and the result is not stored back into the field.
        ''' </summary>
        Private Function GetStfpID() As Guid
            Dim stfpId As Guid = Guid.Empty

            If _stfpId.Equals(Nothing) OrElse _stfpId.Equals(Guid.Empty) Then
                Dim loginService As ILoginService = New LoginService

                stfpId = loginService.GetStfpID()
            Else
                stfpId = _stfpId
            End If

            Return stfpId

        End Function

        ''' <summary>
        ''' Loads the user-name map at most once per translator, as long as the login service
        ''' returns a dictionary. It returns an empty string when the map is missing or the id is
        ''' not in it.
        ''' </summary>
        Private Function GetUserName(ByVal id As Guid) As String
            Dim name As String = String.Empty

            If _users Is Nothing Then
                Dim loginService As ILoginService = New LoginService()
                _users = loginService.GetUserNames()
            End If

            ' The ContainsKey check means an unknown id gives an empty name instead of an
            ' exception.
            If _users IsNot Nothing AndAlso _users.ContainsKey(id) Then
                name = _users.Item(id)
            End If

            Return name

        End Function


#End Region

#Region "   Protected Methods   "
        ''' <summary>
        ''' Business to service.
        ''' </summary>
        ''' <param name="service">The service.</param>
        ''' <param name="value">The value.</param>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicSearch) As TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicSearch
            Dim retObj As TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicSearch = New TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicSearch
            retObj.isNew = value.isNew
            retObj.isChanged = value.isChanged
            retObj.ID = value.ID

            retObj.FFClinicID = value.FFClinicID



            retObj.FFLocalAgencyID = value.FFLocalAgencyID

            retObj.Name = value.Name

            ' If the local value still matches the stored one, the stored value is sent back
            ' untouched, so an unedited date survives the round trip exactly; otherwise the edited
            ' local value is sent, converted to UTC.
            If value.StatusEffectiveDtAsSaved.ToLocalTime().Equals(value.StatusEffectiveDt) Then retObj.StatusEffectiveDt = value.StatusEffectiveDtAsSaved Else retObj.StatusEffectiveDt = value.StatusEffectiveDt.ToUniversalTime()
            ' The saved value is kept when both dates exist and the saved value in local time
            ' equals the current one, or when neither exists. In every other case (a new, edited
            ' or cleared date) the current value is sent; a cleared date becomes Nothing through
            ' the ?. operator. Example: saved 10:00 UTC shows as 12:00 at UTC+2. If it is
            ' unchanged, 10:00 goes back as saved. If it is edited to 14:00 local, 12:00 UTC is
            ' sent.
            If (value.StatusEndDt.HasValue AndAlso value.StatusEndDtAsSaved.HasValue AndAlso value.StatusEndDtAsSaved.Value.ToLocalTime().Equals(value.StatusEndDt.Value)) OrElse (Not value.StatusEndDt.HasValue AndAlso Not value.StatusEndDtAsSaved.HasValue) Then retObj.StatusEndDt = value.StatusEndDtAsSaved Else retObj.StatusEndDt = value.StatusEndDt?.ToUniversalTime()

            Return retObj
        End Function

        ''' <summary>
        ''' Service to business.
        ''' </summary>
        ''' <param name="service">The service.</param>
        ''' <param name="value">The value.</param>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicSearch) As TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicSearch
            Dim retObj As TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicSearch = New TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities.cClinicSearch()
            ' Clearing first leaves OriginalValues holding only the values from this load.
            retObj.OriginalValues.Clear()
            retObj.ID = value.ID
            retObj.OriginalValues.Add("ID", value.ID)
            retObj.FFClinicID = value.FFClinicID
            retObj.OriginalValues.Add("FFClinicID", value.FFClinicID)
            retObj.FFLocalAgencyID = value.FFLocalAgencyID
            retObj.OriginalValues.Add("FFLocalAgencyID", value.FFLocalAgencyID)

            retObj.Name = value.Name
            retObj.OriginalValues.Add("Name", value.Name)

            retObj.StatusEffectiveDt = value.StatusEffectiveDt.ToLocalTime()
            ' The raw service value is kept so BusinessToService can tell whether the user changed
            ' the date.
            retObj.StatusEffectiveDtAsSaved = value.StatusEffectiveDt
            ' Taken from the local value, so it is the day the screen shows.
            retObj.StatusEffectiveDtDate = retObj.StatusEffectiveDt.Date
            ' This is recorded in local time, so it matches the value the entity exposes and not
            ' the saved value.
            retObj.OriginalValues.Add("StatusEffectiveDt", retObj.StatusEffectiveDt)

            If value.StatusEndDt.HasValue Then
                retObj.StatusEndDt = value.StatusEndDt.Value.ToLocalTime()
                retObj.StatusEndDtAsSaved = value.StatusEndDt
                retObj.StatusEndDtDate = retObj.StatusEndDt.Value.Date
            Else
                ' All three fields stay Nothing here, which is the case that BusinessToService
                ' treats as unchanged.
                retObj.StatusEndDt = value.StatusEndDt
                retObj.StatusEndDtAsSaved = value.StatusEndDt
                retObj.StatusEndDtDate = Nothing
            End If

            retObj.OriginalValues.Add("StatusEndDt", retObj.StatusEndDt)

            Return retObj
        End Function

#End Region

    End Class


End Namespace
