Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities

''' <summary>
''' The module's translators as the program registers them, in a zone eleven hours behind UTC, where
''' the 10:30 UTC test times fall on the day before.
''' </summary>
Public Class TranslatorTests
    Implements IDisposable

    ''' <summary>
    ''' The staff id the translators stamp on new and changed records, as the last test asserts.
    ''' </summary>
    Private Shared ReadOnly SignedIn As New Guid("4aa57f18-abf3-42e8-922a-15d8737fb6ed")
    ''' <summary>
    ''' A second staff id. It shows that an existing insert id is kept and that the modified user
    ''' name is looked up per id.
    ''' </summary>
    Private Shared ReadOnly OtherUser As New Guid("3bab4699-e2df-4326-ac92-261bc17e62f4")
    ''' <summary>
    ''' Each test instance starts its own shell and takes the translator service from the root work
    ''' item, so the registered translators are the ones tested.
    ''' </summary>
    Private ReadOnly _translator As IEntityTranslatorService = TALMEBEX.Shell.Program.Start().RootWorkItem.Services.Get(Of IEntityTranslatorService)()
    ''' <summary>
    ''' The TZ value from before the test, restored in Dispose. It may be Nothing.
    ''' </summary>
    Private ReadOnly _zone As String = Environment.GetEnvironmentVariable("TZ")

    Public Sub New()
        Environment.SetEnvironmentVariable("TZ", "Pacific/Pago_Pago")
        ' TimeZoneInfo caches the local zone, so the cache is cleared for the new TZ to take
        ' effect.
        TimeZoneInfo.ClearCachedData()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Restoring Nothing removes the variable again.
        Environment.SetEnvironmentVariable("TZ", _zone)
        TimeZoneInfo.ClearCachedData()
    End Sub

    ''' <summary>
    ''' A service object with every value member set to a value of its own, dates in UTC.
    ''' </summary>
    Private Shared Function Filled(Of T As New)() As T
        Dim item As New T()
        Dim index As Integer = 0
        ' Only writable properties are set. They are counted in reflection order, and the running
        ' index gives each one a distinct value.
        For Each member In GetType(T).GetProperties().Where(Function(p) p.CanWrite)
            index += 1
            Dim value As Object = Nothing
            Select Case If(Nullable.GetUnderlyingType(member.PropertyType), member.PropertyType)
                ' A string property gets its own name, so a mapping that swaps two string fields
                ' fails the comparison.
                Case GetType(String) : value = member.Name
                Case GetType(Integer) : value = index
                Case GetType(Short) : value = CShort(index)
                ' Only names ending in "In" get True, which gives a mix of True and False across
                ' the members.
                Case GetType(Boolean) : value = member.Name.EndsWith("In")
                Case GetType(Guid) : value = Guid.NewGuid()
                ' For example, the third writable property gets 2020-01-04 10:30 UTC. In the test
                ' zone that is 23:30 on 3 January, so a day taken from local time differs from the
                ' UTC day.
                Case GetType(Date) : value = New Date(2020, 1, 1, 10, 30, 0, DateTimeKind.Utc).AddDays(index)
            End Select
            ' Members of other types, such as nested arrays, keep their defaults.
            If value IsNot Nothing Then member.SetValue(item, value, Nothing)
        Next
        Return item
    End Function

    Private Shared Sub AssertKept(ByVal expected As Object, ByVal actual As Object)
        ' Array members are skipped; callers compare nested lists with separate AssertKept calls.
        ' Equals on two Date values ignores Kind, which is why the next line checks Kind on its
        ' own.
        For Each member In expected.GetType().GetProperties().Where(Function(p) Not p.PropertyType.IsArray)
            Assert.True(Equals(member.GetValue(expected, Nothing), member.GetValue(actual, Nothing)), member.Name)
            ' A set nullable date boxes to Date, so it is checked too. Nothing fails the TypeOf
            ' test and is skipped.
            If TypeOf member.GetValue(actual, Nothing) Is Date Then Assert.Equal(DateTimeKind.Utc, CDate(member.GetValue(actual, Nothing)).Kind)
        Next
    End Sub

    ''' <summary>
    ''' Checks that each shown date with a date-only twin has its local day there, then moves it a
    ''' day on, as a user's edit does; gives the edited values by name.
    ''' </summary>
    Private Shared Function CheckDaysAndEdit(ByVal shown As Object) As Dictionary(Of String, Date)
        Dim edited As New Dictionary(Of String, Date)
        ' Only properties that have an "AsSaved" twin are treated as edited dates. Each of them
        ' must also have a "Date" twin, or the lookup on the next line fails.
        For Each member In shown.GetType().GetProperties().Where(Function(p) shown.GetType().GetProperty(p.Name & "AsSaved") IsNot Nothing)
            Dim value As Date = CDate(member.GetValue(shown, Nothing))
            ' The date-only twin must equal the local day. In this zone that is one day before the
            ' UTC day.
            Assert.Equal(Of Date?)(value.Date, CType(shown.GetType().GetProperty(member.Name & "Date").GetValue(shown, Nothing), Date?))
            ' Moving the value a day on gives the reverse translation a value that differs from
            ' the loaded one.
            edited(member.Name) = value.AddDays(1)
            member.SetValue(shown, edited(member.Name), Nothing)
        Next
        ' Without at least one matching date, the checks above would pass without testing
        ' anything.
        Assert.NotEmpty(edited)
        Return edited
    End Function

    Private Shared Sub AssertSentInUtc(ByVal edited As Dictionary(Of String, Date), ByVal sent As Object)
        For Each pair In edited
            ' Every edited local value must reach the service converted to UTC. Comparing as Date?
            ' fits nullable properties.
            Assert.Equal(Of Date?)(pair.Value.ToUniversalTime(), CType(sent.GetType().GetProperty(pair.Key).GetValue(sent, Nothing), Date?))
        Next
    End Sub

    <Fact>
    Public Sub ClinicSearchResultsGoToTheScreenAndBackWithEveryField()
        Dim row = Filled(Of ClinicSearch)()
        Dim screen = _translator.Translate(Of cClinicSearchResultsDatasetEntity)(New ClinicSearchResultsDatasetEntity With {.ClinicSearchList = {row}, .ServiceMessages = {"note"}})
        Dim shown = screen.cClinicSearchList.Single()
        ' Shown dates are the local-time form of the service's UTC values.
        Assert.Equal(row.StatusEffectiveDt.ToLocalTime(), shown.StatusEffectiveDt)
        Assert.Equal({"note"}, screen.cServiceMessages)
        Dim back = _translator.Translate(Of ClinicSearchResultsDatasetEntity)(screen)
        ' A round trip with no edits returns every non-array field equal, with dates of Utc kind.
        AssertKept(row, back.ClinicSearchList.Single())
        CheckDaysAndEdit(shown)
    End Sub

    <Fact>
    Public Sub OnlyEditedDatesGoBackAsEditedAndOriginalValuesHoldTheLoadedOnes()
        Dim edited = Filled(Of ClinicSearch)()
        Dim cleared = Filled(Of ClinicSearch)()
        Dim added = Filled(Of ClinicSearch)()
        ' The added row starts with no end date, so giving it one tests a date that had no loaded
        ' value.
        added.StatusEndDt = Nothing
        Dim rows = _translator.Translate(Of cClinicSearch())({edited, cleared, added})
        Assert.Equal(edited.Name, rows(0).OriginalValues("Name"))
        ' OriginalValues holds the loaded values by property name, with dates in their shown,
        ' local form.
        Assert.Equal(rows(0).StatusEffectiveDt, rows(0).OriginalValues("StatusEffectiveDt"))
        rows(0).StatusEffectiveDt = rows(0).StatusEffectiveDt.AddDays(2)
        rows(0).StatusEndDt = rows(0).StatusEndDt.Value.AddDays(2)
        rows(1).StatusEndDt = Nothing
        rows(2).StatusEndDt = Date.Today
        Dim back = _translator.Translate(Of ClinicSearch())(rows)
        Assert.Equal(rows(0).StatusEffectiveDt.ToUniversalTime(), back(0).StatusEffectiveDt)
        Assert.Equal(Of Date?)(rows(0).StatusEndDt.Value.ToUniversalTime(), back(0).StatusEndDt)
        ' The cleared row's untouched effective date still comes back with Utc kind.
        Assert.Equal(DateTimeKind.Utc, back(1).StatusEffectiveDt.Kind)
        Assert.Null(back(1).StatusEndDt)
        ' Date.Today is local midnight. In this zone it goes back as 11:00 UTC on the same day.
        Assert.Equal(Of Date?)(Date.Today.ToUniversalTime(), back(2).StatusEndDt)
    End Sub

    <Fact>
    Public Sub LocalAgenciesGoToTheScreenAndBackWithTheirClinicLists()
        Dim agency = Filled(Of LocalAgency)()
        Dim clinic = Filled(Of ClinicList)()
        ' Setting the other id makes the shown modified user name come from that id's lookup.
        agency.ModifyStfpID = OtherUser
        agency.ClinicListList = {clinic}
        Dim screen = _translator.Translate(Of cLocalAgenciesEntity)(New LocalAgenciesEntity With {.LocalAgencyList = {agency}})
        Dim shown = screen.cLocalAgencyList.Single()
        Assert.Equal("Marcus Ortega", shown.ModifiedUserName)
        Assert.Equal(clinic.Name, shown.cClinicListList.Single().Name)
        Dim back = _translator.Translate(Of LocalAgenciesEntity)(screen)
        AssertKept(agency, back.LocalAgencyList.Single())
        AssertKept(clinic, back.LocalAgencyList.Single().ClinicListList.Single())
        Dim edited = CheckDaysAndEdit(shown.cClinicListList.Single())
        ' Edits made inside the nested clinic list must reach the service, in UTC, through the
        ' agency's list.
        AssertSentInUtc(edited, _translator.Translate(Of LocalAgenciesEntity)(screen).LocalAgencyList.Single().ClinicListList.Single())
    End Sub

    <Fact>
    Public Sub ClinicsGoToTheScreenAndBackWithTheirFamilyClinics()
        Dim clinic = Filled(Of Clinic)()
        Dim family = Filled(Of FamilyClinic)()
        clinic.ModifyStfpID = SignedIn
        clinic.FamilyClinicList = {family}
        Dim screen = _translator.Translate(Of cClinicsDatasetEntity)(New ClinicsDatasetEntity With {.ClinicList = {clinic}})
        Dim shown = screen.cClinicList.Single()
        Assert.Equal("Dana Whitfield", shown.ModifiedUserName)
        Dim back = _translator.Translate(Of ClinicsDatasetEntity)(screen)
        AssertKept(clinic, back.ClinicList.Single())
        AssertKept(family, back.ClinicList.Single().FamilyClinicList.Single())
        Dim editedClinic = CheckDaysAndEdit(shown)
        Dim editedFamily = CheckDaysAndEdit(shown.cFamilyClinicList.Single())
        ' Translating again after the edits is what carries them back.
        back = _translator.Translate(Of ClinicsDatasetEntity)(screen)
        AssertSentInUtc(editedClinic, back.ClinicList.Single())
        AssertSentInUtc(editedFamily, back.ClinicList.Single().FamilyClinicList.Single())
    End Sub

    <Fact>
    Public Sub NewAndChangedRecordsGetTheSignedInStaffIdAndTheUtcTime()
        ' The start time is taken in UTC so that the stamp range checks compare like with like.
        Dim before As Date = Date.UtcNow
        Dim agency As New cLocalAgency With {.isNew = True}
        ' On a changed record the existing insert id is kept, and only the modify fields get the
        ' signed-in id.
        Dim clinic As New cClinic With {.isChanged = True, .InsertStfpID = OtherUser}
        clinic.cFamilyClinicList.Add(New cFamilyClinic With {.isNew = True})
        Dim savedAgency = _translator.Translate(Of LocalAgency)(agency)
        Dim savedClinic = _translator.Translate(Of Clinic)(clinic)
        Assert.Equal(SignedIn, savedAgency.InsertStfpID)
        Assert.Equal(SignedIn, savedAgency.ModifyStfpID)
        Assert.InRange(savedAgency.InsertDt, before, Date.UtcNow)
        Assert.Equal(OtherUser, savedClinic.InsertStfpID)
        Assert.Equal(SignedIn, savedClinic.ModifyStfpID)
        Assert.InRange(savedClinic.ModifyDt, before, Date.UtcNow)
        ' A new child under a changed parent still gets the signed-in id as its insert id.
        Assert.Equal(SignedIn, savedClinic.FamilyClinicList.Single().InsertStfpID)
    End Sub

End Class
