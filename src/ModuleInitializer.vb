' Module entry point. When the composite UI framework loads the module, it adds a child work item
' controlled by ModuleController under the injected root work item and starts it by calling the
' controller's Run.
Imports TALMEBEX.Infrastructure.Interface
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.ObjectBuilder

Public Class ModuleInitializer
    Inherits Microsoft.Practices.CompositeUI.ModuleInit

    Dim _rootWorkItem As WorkItem

    <InjectionConstructor()> _
    Public Sub New(<ServiceDependency()> ByVal rootWorkItem As WorkItem)
        MyBase.New()
        _rootWorkItem = rootWorkItem
    End Sub

    Public Overrides Sub Load()
        MyBase.Load()
        Dim moduleWorkItem As ControlledWorkItem(Of ModuleController) = _rootWorkItem.WorkItems.AddNew(Of ControlledWorkItem(Of ModuleController))()
        moduleWorkItem.Controller.Run()

    End Sub

End Class
