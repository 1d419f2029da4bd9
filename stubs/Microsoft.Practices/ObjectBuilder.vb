' Stand-in for ObjectBuilder (Microsoft.Practices.ObjectBuilder), which no registry serves: the
' attributes that steer how a work item builds an object.
Namespace Microsoft.Practices.ObjectBuilder

    <AttributeUsage(AttributeTargets.Constructor)> _
    Public NotInheritable Class InjectionConstructorAttribute
        Inherits Attribute
    End Class

    <AttributeUsage(AttributeTargets.Parameter Or AttributeTargets.Property)> _
    Public NotInheritable Class CreateNewAttribute
        Inherits Attribute
    End Class

End Namespace
