Namespace Forms
Partial Friend Class Main
    Inherits Form

End Class
End Namespace
