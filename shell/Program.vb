Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Library
Imports TALMEBEX.SystemAdminProxyService
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Services
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.SecurityController.Services
Imports TALMEBEX.SystemAdmin.SystemWide.ClinicSearch

''' <summary>
''' The program's start: the root work item with its services, the main window and the module.
''' </summary>
Public Module Program

    Public Sub Main()
        Application.EnableVisualStyles()
        Application.Run(Start())
    End Sub

    ''' <summary>
    ''' Builds the root work item, registers the root services, builds the main window and loads
    ''' the clinic search module.
    ''' </summary>
    Public Function Start() As ShellForm
        Dim root As New WorkItem()
        root.Services.AddNew(Of EntityTranslatorService, IEntityTranslatorService)()
        root.Services.AddNew(Of SystemAdminProxy, ISystemAdminProxyService)()
        root.Services.AddNew(Of ErrorMessageService, IErrorMessageService)()
        root.Services.AddNew(Of SecurityService, ISecurityService)()
        Dim shell As ShellForm = root.Items.AddNew(Of ShellForm)()
        root.Workspaces.Add(shell.MainWorkspace, "MainWorkspace")
        root.Items.AddNew(Of ModuleInitializer)().Load()
        Return shell
    End Function

End Module
