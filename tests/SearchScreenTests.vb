Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Services

Public Class SearchScreenTests

    <Fact>
    Public Sub StartLoadsTheModuleWithItsTranslatorsAndCodeService()
        Dim shell = TALMEBEX.Shell.Program.Start()
        Dim moduleItem = shell.RootWorkItem.WorkItems.Single()
        Assert.NotNull(moduleItem.Services.Get(Of CodeService)())
        Dim translator = shell.RootWorkItem.Services.Get(Of IEntityTranslatorService)()
        Dim rows = translator.Translate(Of cClinicSearch())(New TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicSearch() {New TALMEBEX.Services.SystemAdministration.BusinessObjects.ClinicSearch With {.Name = "A"}})
        Assert.Equal("A", rows.Single().Name)
    End Sub

    <Fact>
    Public Sub OpenSearchClinicsFillsTheCombosAndShowsTheSystemMessage()
        Dim screen As New Screen()
        Dim agencies = screen.View.cboLocalAgencyID.Items.Cast(Of cLocalAgency)().Select(Function(a) a.LocalAgency_FFID_Name)
        ' The agency combo starts with a blank entry, so no agency filter is the default. The
        ' remaining entries are expected in this exact order, each shown as its number, a dash and
        ' its name.
        Assert.Equal({"", "101 - Riverbend County Health", "205 - Lakeview Health District", "318 - Hillcrest Family Services"}, agencies)
        Dim statuses = screen.View.cboStatusMain.Items.Cast(Of TALMEBEX.CodeController.Interface.BusinessEntities.cCode)().Select(Function(c) c.LongDc)
        Assert.Equal({"", "Active", "Inactive"}, statuses)
        ' The status combo also starts blank, but the bound status defaults to Active rather than
        ' to the blank entry.
        Assert.Equal("Active", screen.View.CurrentBoundStatus.LongDc)
        ' Opening the screen must also put its title into the shell's system message label.
        Assert.Equal("Search Clinics", screen.Shell.SystemMessageLabel.Text)
    End Sub

    <Fact>
    Public Sub SearchByNameAgencyAndStatusListsTheMatchingClinics()
        Dim screen As New Screen()
        ' Lowercase "lakeview" is expected to find "Lakeview Clinic", so matching on the name
        ' ignores case.
        screen.Search("lakeview", "A", 205)
        Assert.Equal({"Lakeview Clinic"}, screen.Column(0))
        Assert.Equal({"20501"}, screen.Column(1))
        Assert.Equal({"205"}, screen.Column(2))
        Assert.Equal({"Active"}, screen.Column(3))
        ' An empty last message list means this search sent no error.
        Assert.Empty(screen.Spy.Messages.Last())
    End Sub

    <Fact>
    Public Sub StatusFilterJudgesTheDatesAtTheirEdgesAndStatusNameFollowsTheEndDate()
        Dim proxy As New RowsProxy()
        proxy.Add("effective today", 0)
        proxy.Add("ends today", -5, 0)
        proxy.Add("ended yesterday", -5, -1)
        proxy.Add("effective tomorrow", 1)
        Dim screen As New Screen(proxy)
        ' Status A keeps only rows in effect today. The row effective today and the row ending
        ' today both pass, so both date edges count as inclusive.
        screen.Search("x", "A")
        Assert.Equal({"effective today", "ends today"}, screen.Column(0))
        screen.Search("x", "D")
        ' Status D gets the complement: the row whose end was yesterday and the row not yet
        ' effective.
        Assert.Equal({"ended yesterday", "effective tomorrow"}, screen.Column(0))
        ' The status name follows the end date alone. The row starting tomorrow is still named
        ' Active because it has no past end date. The row that ended yesterday is named Inactive.
        Assert.Equal({"Inactive", "Active"}, screen.Column(3))
    End Sub

    <Fact>
    Public Sub SearchWithNoMatchSendsError9032()
        Dim screen As New Screen()
        screen.Search("no such clinic")
        Assert.Equal(Screen.ErrorText(9032), screen.Spy.Messages.Last().Single().PublicErrorDc)
        ' A miss is reported twice: as the message's public error text and in the shell's error
        ' label.
        Assert.Equal(Screen.ErrorText(9032), screen.Shell.ErrorMessageLabel.Text)
    End Sub

    <Fact>
    Public Sub SearchWithNoCriterionListsEveryClinicAndSendsError2321()
        Dim screen As New Screen()
        screen.Search("")
        ' An empty criterion is not refused. All five clinics are listed.
        Assert.Equal(5, screen.View.grdSearchResults.Rows.Count)
        ' The message list before the last is empty, and the last one carries 2321. So a full
        ' listing first sends a clean result and then a separate warning.
        Assert.Empty(screen.Spy.Messages(screen.Spy.Messages.Count - 2))
        Assert.Equal(Screen.ErrorText(2321), screen.Spy.Messages.Last().Single().PublicErrorDc)
    End Sub

    <Fact>
    Public Sub ClinicIdBoxTakesDigitsOnlyAndSearchesById()
        Dim screen As New Screen()
        Dim box = screen.View.txtClinicIDMain
        Dim letter As New KeyPressEventArgs("a"c)
        Screen.Raise(box, "OnKeyPress", letter)
        Assert.True(letter.Handled)
        Dim minus As New KeyPressEventArgs("-"c)
        Screen.Raise(box, "OnKeyPress", minus)
        ' A minus sign is rejected along with letters, so negative ids cannot be typed.
        Assert.True(minus.Handled)
        Dim digit As New KeyPressEventArgs("1"c)
        Screen.Raise(box, "OnKeyPress", digit)
        Assert.False(digit.Handled)
        box.Text = "10101"
        Dim sixth As New KeyPressEventArgs("1"c)
        Screen.Raise(box, "OnKeyPress", sixth)
        ' With five digits already in the box, a sixth digit is rejected even though digits are
        ' otherwise allowed.
        Assert.True(sixth.Handled)
        screen.Search("", "", 0, "10101")
        Assert.Equal({"Riverbend Main Clinic"}, screen.Column(0))
        ' "1O1" holds a letter O. A search by an id that is not all digits ends in the no-match
        ' error 9032 rather than an exception.
        screen.Search("", "", 0, "1O1")
        Assert.Equal(Screen.ErrorText(9032), screen.Spy.Messages.Last().Single().PublicErrorDc)
    End Sub

    <Fact>
    Public Sub HeaderClicksSortAscendingThenDescending()
        Dim screen As New Screen()
        screen.Search("clinic", "")
        Dim grid = screen.View.grdSearchResults
        ' Header clicks are raised with row index -1, the row value a column header click carries.
        Dim click = Sub(column As Integer) Screen.Raise(screen.View, "grdSearchResults_ColumnHeaderMouseClick", grid, New DataGridViewCellMouseEventArgs(column, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        click(1)
        Assert.Equal({"10101", "10102", "20501", "20502", "31801"}, screen.Column(1))
        ' A second click on the same column reverses the order.
        click(1)
        Assert.Equal({"31801", "20502", "20501", "10102", "10101"}, screen.Column(1))
        ' Switching to another column sorts ascending again, so the alphabetically first name
        ' comes to the top.
        click(0)
        Assert.Equal("Hillcrest Clinic", screen.Column(0).First())
    End Sub

    <Fact>
    Public Sub ClickingAClinicNamePublishesItsGuid()
        Dim screen As New Screen()
        screen.Search("Riverbend Main")
        ' A content click on the name cell of the first row publishes that clinic's id, and the
        ' spy records it.
        Screen.Raise(screen.View.grdSearchResults, "OnCellContentClick", New DataGridViewCellEventArgs(0, 0))
        Assert.Equal({New Guid("00a6e799-9d9e-4d91-b8b4-ef6fcf0f281f")}, screen.Spy.ClinicIds)
    End Sub

    <Fact>
    Public Sub CloseRemovesTheMessageAndDisposesTheView()
        Dim screen As New Screen()
        screen.Shell.CloseMenu.PerformClick()
        ' Closing empties the main workspace and disposes the view.
        Assert.Empty(screen.Shell.MainWorkspace.Controls)
        Assert.True(screen.View.IsDisposed)
        Assert.Equal("", screen.Shell.SystemMessageLabel.Text)
    End Sub

    <Fact>
    Public Sub CloseYourViewEndsThePresentersSubscriptions()
        Dim screen As New Screen()
        screen.Spy.PublishCloseYourView()
        Assert.True(screen.View.IsDisposed)
        screen.Shell.SystemMessageLabel.Text = "kept"
        screen.Shell.CloseMenu.PerformClick()
        ' The label keeps its text after the close menu is clicked. So after CloseYourView the
        ' presenter no longer answers the close menu.
        Assert.Equal("kept", screen.Shell.SystemMessageLabel.Text)
    End Sub

    <Fact>
    Public Sub ValidateSendsItsMessagesAndStatusDescriptionComesFromTheCodeTable()
        Dim screen As New Screen()
        Assert.True(screen.Presenter.Validate(New cLocalAgency()))
        ' Validate returns True for a blank agency and still sends exactly one, empty, message
        ' list.
        Assert.Empty(screen.Spy.Messages.Single())
        ' The presenter's default indexer turns a status code into its description from the code
        ' table.
        Assert.Equal("Active", screen.Presenter("A"))
        Assert.Equal("Inactive", screen.Presenter("D"))
    End Sub

End Class
