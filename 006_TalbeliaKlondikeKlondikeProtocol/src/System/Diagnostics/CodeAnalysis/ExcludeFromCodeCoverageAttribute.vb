' Declares an empty marker attribute in System.Diagnostics.CodeAnalysis, internal to this
' assembly, for classes, constructors and methods.
Imports Talbelia.Klondike.KlondikeProtocol
Namespace Global.System.Diagnostics.CodeAnalysis
    <AttributeUsage(AttributeTargets.Class Or AttributeTargets.Constructor Or AttributeTargets.Method)>
    Friend NotInheritable Class ExcludeFromCodeCoverageAttribute
        Inherits Attribute
    End Class
End Namespace
