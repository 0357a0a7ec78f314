' Decides whether a WJ200-family inverter needs a parameter confirmation dialog, and provides that
' dialog. Each of the three shared checks, for template, project and parameter file, requires
' three things: the given version must compare below a threshold, the device name must equal one
' of CHK_DEVICE, and parameter A071 must be nonzero. The template and parameter-file checks also
' require the supplied parameter list to contain an entry of CHK_PARAM_ID. The form lists those
' parameters in a grid and validates edits through the INVInfoClass data filters. On OK it writes
' the converted values back into the INVInfoClass parameter table it was given.
Option Explicit On

Imports Draviria.DeviceSchema

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ConfirmWJ200ParameterForm

    ''' <summary>
    ''' Version thresholds: confirmation is considered only when the checked version compares
    ''' strictly below the matching value.
    ''' </summary>
    Private Shared CHK_TEMPLATE_FILEVERSION As String = "2.1.9.0"
    Private Shared CHK_PARAMETER_FILEVERSION As String = "2.3.9.0"
    Private Shared CHK_PROJECT_VERSION As String = "2.1.9.0"
    ''' <summary>
    ''' Device names are matched by plain string equality, so any other spelling is not a target.
    ''' </summary>
    Private Shared CHK_DEVICE As String() = {"WJ200", "WJ200(Ver.2.x)", "WJ200(Ver.2.xE)", "WJ200(Ver.3.x,3.xE)"}
    Private Shared CHK_PID As String = "A071"
    ''' <summary>
    ''' Parameters whose presence triggers confirmation; the form shows its rows in this order.
    ''' </summary>
    Friend Shared CHK_PARAM_ID As String() = {"A011", "A012", "A020", "A220", "A021", "A022", "A023", "A024", "A025", "A026", "A027", "A028", "A029", "A030", "A031", "A032", "A033", "A034", "A035", "A101", "A102", "A145"}

    Private Shared Function CompareVersion(ByVal checkVer As String, ByVal specVer As String) As Integer
        Dim res As Integer = 0
        Try
            ' 文字列の大小比較ではない
            Dim additionalVer As New Version(checkVer)
            res = additionalVer.CompareTo(New Version(specVer))
        Catch ex As Exception
            ' Any parse failure yields 99, which callers' "< 0" test treats as not needing
            ' confirmation.
            res = 99
        End Try
        Return res
    End Function

    Public Shared Function IsConfirmAtTemplate(ByVal version As String, ByVal deviceName As String, _
                                               ByVal paramList As ICollection(Of String), _
                                               ByVal invinfo As INVInfoClass) As Boolean

        Dim result As Boolean = False
        Dim isTarget As Boolean

        If Not (ConfirmWJ200ParameterForm.CompareVersion(version, CHK_TEMPLATE_FILEVERSION) < 0) Then
            Return result
        End If

        isTarget = False
        For Each chkDevce As String In CHK_DEVICE
            If deviceName = chkDevce Then
                isTarget = True
            End If
        Next
        If isTarget = False Then
            Return result
        End If

        ' A071 missing from the table (index below zero) or with user value 0 means no
        ' confirmation.
        Dim idx As Integer = invinfo.GetParamInfoIndex(CHK_PID)
        If (idx < 0) OrElse (invinfo.INVInfo.ParamInfo(idx).UserValue = 0) Then
            Return result
        End If

        ' The first listed ID found in paramList is enough to return True.
        For Each chkParamId As String In CHK_PARAM_ID
            If paramList.Contains(chkParamId) Then
                result = True
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Same gates as the template check but without the parameter-list test.
    ''' </summary>
    Public Shared Function IsConfirmAtProject(ByVal version As String, ByVal deviceName As String, _
                                              ByVal invinfo As INVInfoClass) As Boolean

        Dim result As Boolean = False
        Dim isTarget As Boolean

        If Not (ConfirmWJ200ParameterForm.CompareVersion(version, CHK_PROJECT_VERSION) < 0) Then
            Return result
        End If

        isTarget = False
        For Each chkDevce As String In CHK_DEVICE
            If deviceName = chkDevce Then
                isTarget = True
            End If
        Next
        If isTarget = False Then
            Return result
        End If

        Dim idx As Integer = invinfo.GetParamInfoIndex(CHK_PID)
        If (idx < 0) OrElse (invinfo.INVInfo.ParamInfo(idx).UserValue = 0) Then
            Return result
        End If

        result = True

        Return result
    End Function

    Public Shared Function IsConfirmAtParameter(ByVal version As String, _
                                                ByVal deviceName As String, _
                                                ByVal paramList As ICollection(Of String), _
                                                ByVal paramValues As IDictionary(Of String, Fdt_Variant)) As Boolean
        Dim result As Boolean = False
        Dim isTarget As Boolean

        ' An empty or Nothing version returns False before any parsing.
        If String.IsNullOrEmpty(version) Then
            Return result
        End If

        If Not (ConfirmWJ200ParameterForm.CompareVersion(version, CHK_PARAMETER_FILEVERSION) < 0) Then
            Return result
        End If

        isTarget = False
        For Each chkDevce As String In CHK_DEVICE
            If deviceName = chkDevce Then
                isTarget = True
            End If
        Next
        If isTarget = False Then
            Return result
        End If

        ' A071 is read from paramValues, not INVInfoClass, through the indexer with no key check,
        ' so the key must be present.
        If paramValues(CHK_PID).ToNumberValueAsPossible = 0 Then
            Return result
        End If

        For Each chkParamId As String In CHK_PARAM_ID
            If paramList.Contains(chkParamId) Then
                result = True
                Exit For
            End If
        Next

        Return result
    End Function


    ''' <summary>
    ''' Parameter table source; ButtonOK_Click overwrites its user values.
    ''' </summary>
    Private mInvInfo As INVInfoClass

    ''' <summary>
    ''' A Nothing paramList shows every CHK_PARAM_ID entry.
    ''' </summary>
    Public Sub New(ByVal invInfo As INVInfoClass, ByVal paramList As ICollection(Of String), ByVal estimate As Boolean)


        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        mInvInfo = invInfo
        If (paramList Is Nothing) Then
            paramList = New List(Of String)(CHK_PARAM_ID)
        End If

        ' The image survives disposal of the icon because ToBitmap creates a separate Bitmap.
        Using eicon As New Icon(SystemIcons.Exclamation, 24, 24)
            Me.PictureBox1.Image = eicon.ToBitmap
        End Using

        Me.DataGridView1.RowCount = 0

        For Each paramId As String In CHK_PARAM_ID

            If paramList.Contains(paramId) = False Then
                Continue For
            End If

            Dim idx As Integer = mInvInfo.GetParamInfoIndex(paramId)
            Dim paramInfo As INVInfoClass.ParamInfoTbl = mInvInfo.INVInfo.ParamInfo(idx)
            Dim pAttribute As New ParameterAttribute With {.Name = paramInfo.Identifier, .Unit = paramInfo.Unit, .ByteLength = paramInfo.Size}

            ' When the filter returns more than two elements with a ParamInfoTbl in ret(1), the
            ' displayed fields come from that table; ret(0) is the value checked against the
            ' range.
            Dim ret() As Object = mInvInfo.ExchangingDataFilter(pAttribute, paramInfo.UserValue, paramInfo.EditValueConvertion)
            If (ret.Length > 2) AndAlso (TypeOf ret(1) Is INVInfoClass.ParamInfoTbl) Then
                Dim prm As INVInfoClass.ParamInfoTbl = CType(ret(1), INVInfoClass.ParamInfoTbl)
                paramInfo = prm
            End If
            Dim cellCount As Integer = Me.DataGridView1.Rows.Add(paramId, paramInfo.Name, paramInfo.GetUserValueStringCulture, paramInfo.Unit, paramInfo.DefaultValue.ToString(paramInfo.NumberFormat), paramInfo.GetRangeString)
            ' An out-of-range value is marked gold but still shown and accepted.
            If (paramInfo.ValidateValue(CType(ret(0), Double)) = False) Then
                Me.DataGridView1.Rows(cellCount).Cells("ColumnValue").Style.BackColor = Color.Gold
            End If

        Next


    End Sub

    ''' <summary>
    ''' Only changes the grid; nothing reaches INVInfoClass until OK.
    ''' </summary>
    Private Sub ButtonSetDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetDefault.Click
        For Each row As DataGridViewRow In DataGridView1.Rows
            row.Cells("ColumnValue").Value = row.Cells("ColumnDefault").Value
            row.Cells("ColumnValue").Style.BackColor = Color.Empty
        Next
    End Sub

    ''' <summary>
    ''' Converts each row's text back through the reverse filter and stores the result as that
    ''' parameter's UserValue.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        For Each row As DataGridViewRow In DataGridView1.Rows
            Dim paramId As String = CType(row.Cells("ColumnID").Value, String)
            Dim idx As Integer = mInvInfo.GetParamInfoIndex(paramId)
            Dim paramInfo As INVInfoClass.ParamInfoTbl = mInvInfo.INVInfo.ParamInfo(idx)
            Dim pAttribute As New ParameterAttribute With {.Name = paramInfo.Identifier, .Unit = CType(row.Cells("ColumnUnit").Value, String), .ByteLength = paramInfo.Size}

            Dim ret() As Object = mInvInfo.ReverseExchangingDataFilter(pAttribute, row.Cells("ColumnValue").Value, paramInfo.EditValueConvertion)
            ' When the filter gives Nothing, the text is parsed directly with the current culture.
            If ret Is Nothing Then ret = New Object() {Double.Parse(CType(row.Cells("ColumnValue").Value, String))}

            mInvInfo.INVInfo.ParamInfo(idx).UserValue = CType(ret(0), Double)
        Next

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Round-trips the typed text through both filters so the cell shows the canonical formatted
    ''' value when the filter gives one, then re-colours it by range.
    ''' </summary>
    Private Sub DataGridView1_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValidated
        Dim row As DataGridViewRow = Me.DataGridView1.Rows(e.RowIndex)

        ' Acts only while the value cell is being edited, so programmatic changes skip the round
        ' trip.
        If (row.Cells("ColumnValue").IsInEditMode() = False) Then
            Return
        End If

        Dim paramId As String = CType(row.Cells("ColumnID").Value, String)
        Dim idx As Integer = mInvInfo.GetParamInfoIndex(paramId)
        Dim paramInfo As INVInfoClass.ParamInfoTbl = mInvInfo.INVInfo.ParamInfo(idx)
        Dim pAttribute As New ParameterAttribute With {.Name = paramInfo.Identifier, .Unit = CType(row.Cells("ColumnUnit").Value, String), .ByteLength = paramInfo.Size}
        Dim ret() As Object = mInvInfo.ReverseExchangingDataFilter(pAttribute, row.Cells("ColumnValue").Value, paramInfo.EditValueConvertion)

        If ret IsNot Nothing Then
            Dim userValue As Double = CType(ret(0), Double)
            ret = mInvInfo.ExchangingDataFilter(pAttribute, userValue, paramInfo.EditValueConvertion)
            If (ret IsNot Nothing) AndAlso (ret.Length > 2) AndAlso (TypeOf ret(1) Is INVInfoClass.ParamInfoTbl) Then
                Dim prm As INVInfoClass.ParamInfoTbl = CType(ret(1), INVInfoClass.ParamInfoTbl)
                paramInfo = prm
                row.Cells("ColumnValue").Value = paramInfo.GetUserValueStringCulture
            End If
            ' The colour follows the forward filter's ret(0), which is the value after
            ' reconversion.
            If (paramInfo.ValidateValue(CType(ret(0), Double)) = True) Then
                row.Cells("ColumnValue").Style.BackColor = Color.Empty
            Else
                row.Cells("ColumnValue").Style.BackColor = Color.Gold
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting e.Cancel keeps the cell in edit mode until the text both parses as a Double in the
    ''' current culture and converts through the reverse filter.
    ''' </summary>
    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        Dim row As DataGridViewRow = Me.DataGridView1.Rows(e.RowIndex)

        If (row.Cells("ColumnValue").IsInEditMode() = False) Then
            Return
        End If

        Dim userValue As Double
        If (Double.TryParse(CType(e.FormattedValue, String), userValue) = False) Then
            e.Cancel = True
            Return
        End If

        Dim paramId As String = CType(row.Cells("ColumnID").Value, String)
        Dim idx As Integer = mInvInfo.GetParamInfoIndex(paramId)
        Dim paramInfo As INVInfoClass.ParamInfoTbl = mInvInfo.INVInfo.ParamInfo(idx)
        Dim pAttribute As New ParameterAttribute With {.Name = paramInfo.Identifier, .Unit = CType(row.Cells("ColumnUnit").Value, String), .ByteLength = paramInfo.Size}
        Dim ret() As Object = mInvInfo.ReverseExchangingDataFilter(pAttribute, e.FormattedValue, paramInfo.EditValueConvertion)
        If ret Is Nothing Then
            e.Cancel = True
        End If
    End Sub

End Class
