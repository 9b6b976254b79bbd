Partial Class LayManager
    Inherits Form

End Class
