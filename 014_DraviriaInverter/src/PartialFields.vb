' The fields that these partial classes use but whose declaring pieces are not in the project: the
' link to the DTM (FdtInterfaceImpl) each part object works for, set by its constructor.

Partial Public Class AsyncronousProcessManager
    Private mFdtInterfaceImpl As FdtInterfaceImpl
End Class

Partial Public Class DtmFunction
    Private mFdtInterfaceImpl As FdtInterfaceImpl
End Class

Partial Public Class DtmParameter
    Private mFdtInterfaceImpl As FdtInterfaceImpl
End Class

Partial Public Class SettingIniClass
    Private mFdtInterfaceImpl As FdtInterfaceImpl
End Class

Partial Public Class UserTemplate
    Private mFdtInterfaceImpl As FdtInterfaceImpl
End Class

Partial Public Class PcModeChangeCheckDialog
    Private mFdtInterfaceImpl As FdtInterfaceImpl
End Class

Namespace Trace.Forms
    Partial Public Class MainForm
        Private mFdtInterfaceImpl As FdtInterfaceImpl
    End Class

    Partial Public Class Channel
        Private mFdtInterface As FdtInterfaceImpl
    End Class
End Namespace

Namespace Trans
    Partial Friend Class BaseParameterTranslator
        Protected mFdtInterfaceImpl As FdtInterfaceImpl
    End Class

    Partial Public Class ParameterTranslatorCsvForm
        Private mFdtInterfaceImpl As FdtInterfaceImpl
    End Class
End Namespace

Namespace Wizard
    Partial Public Class DataAccess
        Friend moInterface As FdtInterfaceImpl
    End Class
End Namespace

Partial Public Class ProgressDialog
    Private mFdtInterfaceImpl As FdtInterfaceImpl
End Class
