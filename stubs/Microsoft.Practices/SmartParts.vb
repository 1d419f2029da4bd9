' Stand-in for the Composite UI Application Block's smart parts and Windows Forms workspaces
' (Microsoft.Practices.CompositeUI.SmartParts, .WinForms), which no registry serves.
Imports Microsoft.Practices.CompositeUI.SmartParts

Namespace Microsoft.Practices.CompositeUI.SmartParts

    <AttributeUsage(AttributeTargets.Class)> _
    Public NotInheritable Class SmartPartAttribute
        Inherits Attribute
    End Class

    Public Interface IWorkspace
        Sub Show(ByVal smartPart As Object)
        Sub Close(ByVal smartPart As Object)
    End Interface

End Namespace

Namespace Microsoft.Practices.CompositeUI.WinForms

    ''' <summary>
    ''' A panel that shows each smart part filling it, the newest in front.
    ''' </summary>
    Public Class DeckWorkspace
        Inherits Panel
        Implements IWorkspace

        Public Overloads Sub Show(ByVal smartPart As Object) Implements IWorkspace.Show
            Dim view As Control = DirectCast(smartPart, Control)
            If TypeOf view Is Form Then DirectCast(view, Form).TopLevel = False
            Controls.Add(view)
            view.Dock = DockStyle.Fill
            view.Show()
            view.BringToFront()
        End Sub

        Public Sub Close(ByVal smartPart As Object) Implements IWorkspace.Close
            Controls.Remove(DirectCast(smartPart, Control))
        End Sub
    End Class

End Namespace
