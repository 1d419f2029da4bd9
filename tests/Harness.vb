Imports System.Reflection
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.SystemAdminProxyService
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch
Imports TALMEBEX.Shell

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program through its own start routine and opens the search screen from its menu.
''' </summary>
Public Class Screen
    ''' <summary>
    ''' Field initializers run before the constructor body. So the shell is started and the spy has
    ''' joined the root work item's topics before the constructor clicks the menu, and the spy hears
    ''' everything the search screen publishes.
    ''' </summary>
    Public ReadOnly Shell As ShellForm = Program.Start()
    ''' <summary>
    ''' AddNew on Items builds the spy in the root work item, which hooks its publication and
    ''' subscriptions to their topics.
    ''' </summary>
    Public ReadOnly Spy As TopicSpy = Shell.RootWorkItem.Items.AddNew(Of TopicSpy)()
    Public View As ClinicSearchView

    Public Sub New(Optional ByVal proxy As ISystemAdminProxyService = Nothing)
        ' Added before the menu click, so the screen that click opens can resolve this proxy from
        ' the root work item.
        If proxy IsNot Nothing Then Shell.RootWorkItem.Services.Add(Of ISystemAdminProxyService)(proxy)
        ' Button.PerformClick does nothing unless the button can be selected, and that needs its
        ' form to be visible, so the shell is shown before any search is clicked.
        Shell.Show()
        Shell.SearchClinicsMenu.PerformClick()
        ' DeckWorkspace.Show calls BringToFront, which moves the newest view to index 0 of
        ' Controls, so index 0 is the screen the click just opened.
        View = DirectCast(Shell.MainWorkspace.Controls(0), ClinicSearchView)
    End Sub

    Public ReadOnly Property Presenter() As ClinicSearchViewPresenter
        Get
            ' Single throws unless the root holds exactly one child work item. Last takes the most
            ' recently built presenter if there are several.
            Return Shell.RootWorkItem.WorkItems.Single().Items.OfType(Of ClinicSearchViewPresenter)().Last()
        End Get
    End Property

    ''' <summary>
    ''' Fills the criteria as a user does and clicks Search.
    ''' </summary>
    Public Sub Search(ByVal clinicName As String, Optional ByVal status As String = "", Optional ByVal agencyID As Short = 0, Optional ByVal clinicID As String = "")
        View.txtClinicNameMain.Text = clinicName
        View.txtClinicIDMain.Text = clinicID
        ' An empty status picks index 0. Otherwise, the text the presenter gives for the status is
        ' matched exactly in the combo box, and a text not found gives -1, which clears the
        ' selection.
        View.cboStatusMain.SelectedIndex = If(status = "", 0, View.cboStatusMain.FindStringExact(Presenter(status)))
        View.cboLocalAgencyID.SelectedValue = agencyID
        View.btnSearch.PerformClick()
    End Sub

    Public Function Column(ByVal index As Integer) As String()
        ' One entry per grid row, as displayed, so any column formatting is applied.
        Return View.grdSearchResults.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(index).FormattedValue)).ToArray()
    End Function

    ''' <summary>
    ''' Calls a control's protected On... method or a view's event handler, as a user's click or key
    ''' press does.
    ''' </summary>
    Public Shared Sub Raise(ByVal target As Object, ByVal method As String, ByVal ParamArray arguments As Object())
        ' Non-public instance methods only, including inherited protected ones. An unknown name
        ' leaves Nothing and the Invoke throws NullReferenceException; overloads of the name throw
        ' AmbiguousMatchException.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, arguments)
    End Sub

    Public Shared Function ErrorText(ByVal errorId As Integer) As String
        ' Reads the text from the same data the back end serves, so expectations follow the data
        ' file rather than fixed strings.
        Return New ErrorMessageController.Services.ErrorMessageService().GetErrorMessage(errorId).PublicErrorDc
    End Function
End Class

''' <summary>
''' Joins the topics as the rest of the program does: records what it hears, publishes CloseYourView.
''' </summary>
Public Class TopicSpy
    ''' <summary>
    ''' Filled in the order the topics fire.
    ''' </summary>
    Public ReadOnly Messages As New List(Of ClientList(Of cErrorMessage))
    Public ReadOnly ClinicIds As New List(Of Guid)

    <EventPublication("CloseYourView", PublicationScope.Global)> _
    Public Event CloseYourView As EventHandler(Of EventArgs(Of Boolean))

    Public Sub PublishCloseYourView()
        RaiseEvent CloseYourView(Me, New EventArgs(Of Boolean)(True))
    End Sub

    ''' <summary>
    ''' With no Thread option, this is called on whichever thread fires the topic.
    ''' </summary>
    <EventSubscription("ShowMessages")> _
    Public Sub OnShowMessages(ByVal sender As Object, ByVal e As EventArgs(Of ClientList(Of cErrorMessage)))
        Messages.Add(e.Data)
    End Sub

    <EventSubscription("Set Clinic ID")> _
    Public Sub OnSetClinicID(ByVal sender As Object, ByVal e As EventArgs(Of Guid))
        ClinicIds.Add(e.Data)
    End Sub
End Class

''' <summary>
''' A back-end proxy that answers every search with the rows it is given.
''' </summary>
Public Class RowsProxy
    Implements ISystemAdminProxyService

    Public ReadOnly Rows As New List(Of ClinicSearch)

    Public Sub Add(ByVal name As String, ByVal effectiveInDays As Integer, Optional ByVal endInDays As Integer? = Nothing)
        ' Local midnight converted to UTC: on a machine at UTC+2 this is 22:00 of the previous
        ' day.
        Dim today As Date = Date.Today.ToUniversalTime()
        ' IDs follow insertion order: on an empty list, Add("A", -5, 3) gives FFClinicID 1,
        ' effective five days ago and ending in three days; without endInDays there is no end
        ' date.
        Rows.Add(New ClinicSearch With {.ID = Guid.NewGuid(), .FFClinicID = Rows.Count + 1, .FFLocalAgencyID = 1, .Name = name,
                 .StatusEffectiveDt = today.AddDays(effectiveInDays), .StatusEndDt = If(endInDays.HasValue, today.AddDays(endInDays.Value), CType(Nothing, Date?))})
    End Sub

    Public Function SearchClinic(ByVal clinicID As Integer?, ByVal clinicName As String, ByVal agencyID As Short?, ByVal status As String) As ClinicSearchResultsDatasetEntity Implements ISystemAdminProxyService.SearchClinic
        ' Every criterion is ignored, so each search returns all the rows, in a new array each
        ' time.
        Return New ClinicSearchResultsDatasetEntity With {.ClinicSearchList = Rows.ToArray()}
    End Function
End Class
