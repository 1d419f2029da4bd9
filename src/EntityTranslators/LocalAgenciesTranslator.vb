Imports System
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.LoginController.Interface.Services
Imports ClinicSearchBE = TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities
Imports ClinicSearchBO = TALMEBEX.Services.SystemAdministration.BusinessObjects


Namespace EntityTranslators

    ''' <summary>
    ''' Translator for LocalAgenciesEntity entity.
    ''' </summary>
    Public Class LocalAgenciesTranslator
        Inherits EntityMapperTranslator(Of ClinicSearchBE.cLocalAgenciesEntity, ClinicSearchBO.LocalAgenciesEntity)

        ''' <summary>
        ''' While this is Guid.Empty, GetSessionID asks LoginService on each call.
        ''' </summary>
        Private _sessionId As Guid

        ''' <summary>
        ''' Leaves the session id empty, so it is fetched from LoginService at save time.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Instantiate the transaltor
        ''' </summary>
        ''' <param name="sessionId">the Session Id</param>
        Public Sub New(ByVal sessionId As Guid)
            Me._sessionId = sessionId
        End Sub

        Public Overridable Property SessionID() As Guid
            Get
                Return Me._sessionId
            End Get
            Set(ByVal value As Guid)
                Me._sessionId = value
            End Set
        End Property

        ''' <summary>
        ''' Handles retrieving the Session Id since direct calls to LoginService break the contract of Service and Business translation.
        ''' </summary>
        Private Function GetSessionID() As Guid
            Dim val As Guid = Guid.Empty
            Dim svc As ILoginService

            ' A new LoginService is created on each call; nothing is cached.
            If _sessionId.Equals(Guid.Empty) OrElse _sessionId.Equals(Nothing) Then
                svc = New LoginController.Services.LoginService()
                val = svc.GetSessionID()
            Else
                val = _sessionId
            End If

            Return val
        End Function

        ''' <summary>
        ''' An example of a business to service translation.
        ''' </summary>
        ''' <param name="service">The EntityTranslatorService instance to use for collection translation if any.</param>
        ''' <param name="value">The business instance</param>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As ClinicSearchBE.cLocalAgenciesEntity) As ClinicSearchBO.LocalAgenciesEntity
            Dim bo As ClinicSearchBO.LocalAgenciesEntity = New ClinicSearchBO.LocalAgenciesEntity()
            ' Only the wrapper carries the session id; it is set on every save.
            bo.SessionID = Me.GetSessionID()
            ' Both lists must not be Nothing, since ToArray is called on them directly. Deleted
            ' agencies stay in their own list, so removals are not mixed with rows to save.
            bo.LocalAgencyList = service.Translate(Of ClinicSearchBO.LocalAgency())(value.cLocalAgencyList.ToArray())
            bo.LocalAgencyDeletedList = service.Translate(Of ClinicSearchBO.LocalAgency())(value.cLocalAgencyDeletedList.ToArray())

            Return bo
        End Function

        ''' <summary>
        ''' An example of a service to business translation.
        ''' </summary>
        ''' <param name="service">The EntityTranslatorService instance to use for collection translation if any.</param>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As ClinicSearchBO.LocalAgenciesEntity) As ClinicSearchBE.cLocalAgenciesEntity
            Dim be As New ClinicSearchBE.cLocalAgenciesEntity()

            ' Service messages are carried back for display; this direction sets no session id.
            be.cServiceMessages = New ClientList(Of String)(value.ServiceMessages)

            ' The live and deleted lists are rebuilt separately, keeping the split made on save.
            Dim localList As ClinicSearchBE.cLocalAgency() = service.Translate(Of ClinicSearchBE.cLocalAgency())(value.LocalAgencyList)
            be.cLocalAgencyList = New ClientList(Of ClinicSearchBE.cLocalAgency)(localList)

            Dim localDeleteList As ClinicSearchBE.cLocalAgency() = service.Translate(Of ClinicSearchBE.cLocalAgency())(value.LocalAgencyDeletedList)
            be.cLocalAgencyDeletedList = New ClientList(Of ClinicSearchBE.cLocalAgency)(localDeleteList)

            Return be
        End Function

    End Class
End Namespace
