Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.WinForms
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities

''' <summary>
''' The main window: a menu that publishes the module's topics, the MainWorkspace the module's
''' screens open in, and a status line for the system message and the error messages.
''' </summary>
Public Class ShellForm
    Inherits Form

    ''' <summary>
    ''' Docked to Fill, so it takes whatever client area the menu strip and status strip leave.
    ''' </summary>
    Public ReadOnly MainWorkspace As New DeckWorkspace With {.Dock = DockStyle.Fill}
    Public ReadOnly SearchClinicsMenu As New ToolStripMenuItem("Search Clinics")
    Public ReadOnly CloseMenu As New ToolStripMenuItem("Close")
    Public ReadOnly SystemMessageLabel As New ToolStripStatusLabel()
    Public ReadOnly ErrorMessageLabel As New ToolStripStatusLabel()

    ''' <summary>
    ''' Filled when the form is built up in a work item, and Nothing before that; the harness
    ''' reaches the root work item's services and child work items through it.
    ''' </summary>
    <ServiceDependency()> _
    Public Property RootWorkItem() As WorkItem

    ''' <summary>
    ''' Raising SearchClinics fires the global "Search Clinics" topic, so every subscriber in the
    ''' work item tree is called with the shell as sender.
    ''' </summary>
    <EventPublication("Search Clinics", PublicationScope.Global)> _
    Public Event SearchClinics As EventHandler

    ''' <summary>
    ''' CloseScreen carries a Boolean, which the Close menu sets to True.
    ''' </summary>
    <EventPublication("Close", PublicationScope.Global)> _
    Public Event CloseScreen As EventHandler(Of EventArgs(Of Boolean))

    Public Sub New()
        Text = "Clinic Administration"
        ClientSize = New Size(1000, 700)
        Dim menu As New MenuStrip()
        menu.Items.AddRange(New ToolStripItem() {SearchClinicsMenu, CloseMenu})
        Dim status As New StatusStrip()
        status.Items.AddRange(New ToolStripItem() {SystemMessageLabel, ErrorMessageLabel})
        ' MainWorkspace is added first, so it sits at the front of the z-order. Windows Forms
        ' docks from the back, so the menu (Top) and status strip (Bottom) claim their edges
        ' before the Fill workspace takes the rest; added later, the workspace would run under
        ' them.
        Controls.AddRange(New Control() {MainWorkspace, menu, status})
        MainMenuStrip = menu
        ' The menu's own sender and arguments are dropped: subscribers get the shell as sender and
        ' EventArgs.Empty.
        AddHandler SearchClinicsMenu.Click, Sub(sender, e) RaiseEvent SearchClinics(Me, System.EventArgs.Empty)
        AddHandler CloseMenu.Click, Sub(sender, e) RaiseEvent CloseScreen(Me, New EventArgs(Of Boolean)(True))
    End Sub

    ''' <summary>
    ''' Delivered on the user interface thread, because the label belongs to the form's thread and
    ''' may be set only there.
    ''' </summary>
    <EventSubscription("SystemMessage", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnSystemMessage(ByVal sender As Object, ByVal e As EventArgs(Of String))
        ' Each message replaces the previous one; nothing here clears it.
        SystemMessageLabel.Text = e.Data
    End Sub

    <EventSubscription("ShowMessages", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnShowMessages(ByVal sender As Object, ByVal e As EventArgs(Of ClientList(Of cErrorMessage)))
        ' Joins the messages' PublicErrorDc texts with single spaces: "Name required" and "Bad ID"
        ' give "Name required Bad ID". An empty list blanks the label, and a Data of Nothing
        ' throws in Select.
        ErrorMessageLabel.Text = String.Join(" ", e.Data.Select(Function(m) m.PublicErrorDc))
    End Sub

    ''' <summary>
    ''' In the full program the clinic details module opens the clinic here.
    ''' </summary>
    <EventSubscription("Set Clinic ID", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnSetClinicID(ByVal sender As Object, ByVal e As EventArgs(Of Guid))
        ' Only writes the ID to the console; the form shows nothing for it.
        Console.WriteLine("Set Clinic ID: " & e.Data.ToString())
    End Sub

End Class
