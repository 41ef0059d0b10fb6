''' <summary>
''' A component an app registers. AppComponentInfo describes each one, so every entry of
''' App.Components can be handed to App.RegisterComponent.
''' </summary>
Public MustInherit Class AppComponent
    Inherits CrossAppDomainObject

End Class
