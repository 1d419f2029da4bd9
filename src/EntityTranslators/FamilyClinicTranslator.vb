Imports System
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.LoginController.Interface.Services
Imports ClinicSearchBE = TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities
Imports ClinicSearchBO = TALMEBEX.Services.SystemAdministration.BusinessObjects


Namespace EntityTranslators

    ''' <summary>
    ''' Translator for FamilyClinic entity.
    ''' </summary>
    Public Class FamilyClinicTranslator
        Inherits EntityMapperTranslator(Of ClinicSearchBE.cFamilyClinic, ClinicSearchBO.FamilyClinic)

        ''' <summary>
        ''' While this is Guid.Empty, GetStfpID asks LoginService on every call instead of using it.
        ''' </summary>
        Private _stfpId As Guid
        ''' <summary>
        ''' Nothing means not loaded yet; GetUserName then fills it once from LoginService and keeps
        ''' it.
        ''' </summary>
        Private _users As Dictionary(Of Guid, String)

        ''' <summary>
        ''' Leaves the Stfp Id empty and the user list unset, so both come from LoginService when
        ''' first needed.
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
        ''' Setting Guid.Empty makes GetStfpID ask LoginService again.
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

            ' A new LoginService is created on each call, with no caching; a new record calls this
            ' twice, once for the insert stamp and once for the modify stamp.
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
            ' Loaded at most once per translator instance; if the service returns Nothing, the
            ' next call tries again.
            If _users Is Nothing Then
                svc = New LoginController.Services.LoginService()
                _users = svc.GetUserNames()
            End If

            ' An id not in the list gives an empty name rather than an error.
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
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As ClinicSearchBE.cFamilyClinic) As ClinicSearchBO.FamilyClinic
            Dim bo As ClinicSearchBO.FamilyClinic = New ClinicSearchBO.FamilyClinic()

            bo.isNew = value.isNew
            bo.isChanged = value.isChanged
            bo.ID = value.ID
            bo.Cln_ID = value.Cln_ID
            bo.BFam_ID = value.BFam_ID

            ' Insert stamps are set only on new records; existing ones keep the values they were
            ' loaded with, so the creator and creation time survive edits.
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

            ' Modify stamps follow either flag, so a new record gets both stamps from the current
            ' user. The two UtcNow reads are separate, so InsertDt and ModifyDt can differ by a
            ' few ticks.
            If value.isChanged Or value.isNew Then
                bo.ModifyStfpID = Me.GetStfpID()
            Else
                bo.ModifyStfpID = value.ModifyStfpID
            End If

            If value.isChanged Or value.isNew Then
                bo.ModifyDt = DateTime.UtcNow
            Else
                bo.ModifyDt = value.ModifyDt
            End If

            'An edited date is converted back to UTC.
            If value.EffectiveDtAsSaved.ToLocalTime().Equals(value.EffectiveDt) Then
                ' EffectiveDt holds the loaded value in local time and EffectiveDtAsSaved the raw
                ' one. If the raw value converted to local still matches, the user left it alone
                ' and the raw value goes back untouched; for example 14:00 UTC shown as 09:00 at
                ' UTC-5.
                bo.EffectiveDt = value.EffectiveDtAsSaved
            Else
                ' An edited value is held in local time on screen and goes back in UTC.
                bo.EffectiveDt = value.EffectiveDt.ToUniversalTime()
            End If

            ' The saved value is reused when both are empty, or when both are set and the saved
            ' one still matches after local conversion. Any other case, including a cleared or
            ' newly entered end date, sends the screen value in UTC.
            If (value.EndDt.HasValue AndAlso value.EndDtAsSaved.HasValue AndAlso value.EndDtAsSaved.Value.ToLocalTime().Equals(value.EndDt.Value)) _
                OrElse _
                (Not value.EndDt.HasValue AndAlso Not value.EndDtAsSaved.HasValue) Then
                bo.EndDt = value.EndDtAsSaved
            Else
                bo.EndDt = value.EndDt?.ToUniversalTime()
            End If

            Return bo
        End Function

        ''' <summary>
        ''' An example of a service to business translation.
        ''' </summary>
        ''' <param name="service">The EntityTranslatorService instance to use for collection translation if any.</param>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As ClinicSearchBO.FamilyClinic) As ClinicSearchBE.cFamilyClinic
            Dim be As New ClinicSearchBE.cFamilyClinic()

            ' Change tracking starts from only the values read here.
            be.OriginalValues.Clear()
            be.ID = value.ID
            be.OriginalValues.Add("ID", value.ID)
            be.Cln_ID = value.Cln_ID
            be.OriginalValues.Add("Cln_ID", value.Cln_ID)
            be.BFam_ID = value.BFam_ID
            be.OriginalValues.Add("BFam_ID", value.BFam_ID)
            be.InsertStfpID = value.InsertStfpID
            be.OriginalValues.Add("InsertStfpID", value.InsertStfpID)
            be.InsertDt = value.InsertDt
            be.OriginalValues.Add("InsertDt", value.InsertDt)
            be.LocalInsertDt = value.InsertDt.ToLocalTime()
            be.ModifyStfpID = value.ModifyStfpID
            be.OriginalValues.Add("ModifyStfpID", value.ModifyStfpID)
            be.ModifiedUserName = Me.GetUserName(value.ModifyStfpID)
            be.ModifyDt = value.ModifyDt
            be.OriginalValues.Add("ModifyDt", value.ModifyDt)
            ' ModifiedDate is formatted from the UTC value and LocalModifiedDate from local time,
            ' so near midnight they fall on different days: 03:00 UTC is 22:00 the previous day at
            ' UTC-5. In a custom format, "/" becomes the current culture's date separator.
            be.ModifiedDate = value.ModifyDt.ToString("MM/dd/yyyy")
            be.LocalModifiedDt = value.ModifyDt.ToLocalTime()
            be.LocalModifiedDate = value.ModifyDt.ToLocalTime().ToString("MM/dd/yyyy")
            ' The screen works in local time; the raw value is kept in EffectiveDtAsSaved for the
            ' comparison on save. EffectiveDtDate takes the date part of the local value.
            be.EffectiveDt = value.EffectiveDt.ToLocalTime()
            be.EffectiveDtAsSaved = value.EffectiveDt
            be.EffectiveDtDate = be.EffectiveDt.Date
            ' Recorded in local form, so change tracking compares against what the screen shows.
            be.OriginalValues.Add("EffectiveDt", be.EffectiveDt)
            If value.EndDt.HasValue Then
                be.EndDt = value.EndDt.Value.ToLocalTime()
                be.EndDtAsSaved = value.EndDt
                be.EndDtDate = be.EndDt.Value.Date
            Else
                ' With no end date all three stay empty, which lets BusinessToService send it back
                ' as empty.
                be.EndDt = value.EndDt
                be.EndDtAsSaved = value.EndDt
                be.EndDtDate = Nothing
            End If
            be.OriginalValues.Add("EndDt", be.EndDt)

            Return be
        End Function

    End Class
End Namespace
