Namespace Trace.Data
    Partial Class GraphicalIcons

    End Class

End Namespace
