Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.Interface.BusinessEntities
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch.EntityTranslators
Imports TALMEBEX.CodeController.Services
Imports Microsoft.Practices.CompositeUI.EventBroker

''' <summary>
''' Controller for the clinic search work item. It registers translators and services, then shows
''' the search view when "Search Clinics" is published.
''' </summary>
Public Class ModuleController
    Inherits WorkItemController
#Region " public Methods "

    ''' <summary>
    ''' Translators and CodeService are set up here so they exist before any "Search Clinics" event
    ''' shows the view and its presenter.
    ''' </summary>
    Public Overrides Sub Run()
        'Registers typed entities for translation
        RegisterEntityTranslators()   '' translator services

        'Adds new workitem level services
        AddServices()
        'Extend the menus and toolstrips of the main window
        ExtendMenu()
        ExtendToolStrip()
        'Create and populate smartparts
        AddViews()
    End Sub
    Private Sub AddServices()
        'Add any workitem level services
        WorkItem.Services.AddNew(Of CodeService)()
    End Sub
    Private Sub ExtendMenu()
        'Demo of how we can extend the menu's defined at the main window

    End Sub
    Private Sub ExtendToolStrip()
        'Demo of how we can extend toolstrips defined at the main window

    End Sub
    Private Sub AddViews()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread because it creates and shows a view.
    ''' </summary>
    <EventSubscription("Search Clinics", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnSearchClinics(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim subView As Object

        subView = Me.ShowViewInWorkspace(Of ClinicSearchView)("MainWorkspace")
        ' The view stays shown in MainWorkspace. Only its entry in this work item's SmartParts is
        ' removed.
        WorkItem.SmartParts.Remove(subView)

    End Sub
    Private Sub RegisterEntityTranslators()

        ' Don't add them to the work items, as they serve no purpose here since
        ' the presenters, which are the consumers of this service, are at the
        ' global level
        Dim _translator As IEntityTranslatorService = Me.WorkItem.Services.Get(Of IEntityTranslatorService)(True)
        _translator.RegisterEntityTranslator(New ClinicsDatasetTranslator)
        _translator.RegisterEntityTranslator(New ClinicSearchResultsDatasetTranslator)
        _translator.RegisterEntityTranslator(New ClinicSearchTranslator)
        _translator.RegisterEntityTranslator(New ClinicTranslator)
        _translator.RegisterEntityTranslator(New LocalAgenciesTranslator)
        _translator.RegisterEntityTranslator(New LocalAgencyTranslator)
        _translator.RegisterEntityTranslator(New ClinicListTranslator)
        _translator.RegisterEntityTranslator(New FamilyClinicTranslator)
    End Sub
#End Region

End Class
