''' <summary>
''' Declares an empty Friend class that shares its name with the settings form.
''' </summary>
Friend Class CtrlSettingOpeForm

End Class
