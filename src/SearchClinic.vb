''' <summary>
''' Declares a class whose Methods and Events regions contain no members.
''' </summary>
Public Class SearchClinic

#Region "Methods"


#End Region

#Region "Events"


#End Region

End Class
