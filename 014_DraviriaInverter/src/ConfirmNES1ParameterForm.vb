''' <summary>
''' A dialog that decides whether a listed set of inverter parameters must be confirmed and then
''' lets the user review and edit them. The three shared checks pass only when a version is older
''' than its threshold, the device name matches, and, for the template and parameter checks, at
''' least one checked ID is present. The constructor fills the grid from the shared mInvInfo and
''' paints out-of-range values gold. Cell validation rejects bad input, re-formats accepted input
''' and repaints it. OK converts each row's text back and writes it into mInvInfo.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class ConfirmNES1ParameterForm
    Private Shared CHK_TEMPLATE_FILEVERSION As String = "2.1.10.2"
    Private Shared CHK_PARAMETER_FILEVERSION As String = "2.3.10.2"
    Private Shared CHK_PROJECT_VERSION As String = "2.1.10.2"
    Private Shared CHK_DEVICE As String = "NES1"
    ''' <summary>
    ''' Parameter IDs that trigger confirmation. Their order also sets the grid row order, because
    ''' the constructor walks this array rather than the caller's list.
    ''' </summary>
    Friend Shared CHK_PARAM_ID() As String = {"b051", "b052", "b101", "b103", "b105", "b107", "b109", "b111", "b113", "b131"}

    Private Shared Function CompareVersion(checkVer As String, specVer As String) As Integer
        Dim iResult As Integer = 0
        Try
            Dim v As New Version(checkVer)
            iResult = v.CompareTo(New Version(specVer))
        Catch ex As Exception
            iResult = 99
        End Try
        Return iResult
    End Function

    Public Shared Function IsConfirmAtTemplate(version As String, deviceName As String, paramList As ICollection(Of String)) As Boolean
        Dim bResult As Boolean = False

        ' A version equal to or newer than the threshold needs no confirmation, so only older
        ' files go on to the device and ID checks.
        If CompareVersion(version, CHK_TEMPLATE_FILEVERSION) >= 0 Then
            Return (bResult)
        End If

        If deviceName <> CHK_DEVICE Then
            Return (bResult)
        End If

        For Each paramID As String In CHK_PARAM_ID
            ' One matching ID is enough to require confirmation.
            If paramList.Contains(paramID) Then
                bResult = True
                Exit For
            End If
        Next

        Return (bResult)
    End Function

    Public Shared Function IsConfirmAtProject(version As String, deviceName As String) As Boolean
        Dim bResult As Boolean = False

        If CompareVersion(version, CHK_PROJECT_VERSION) >= 0 Then
            Return (bResult)
        End If

        If deviceName <> CHK_DEVICE Then
            Return (bResult)
        End If

        bResult = True

        Return (bResult)
    End Function

    Public Shared Function IsConfirmAtParameter(version As String, deviceName As String, paramList As ICollection(Of String)) As Boolean
        Dim bResult As Boolean = False

        ' An empty version returns False before parsing. This gives the same result
        ' CompareVersion's 99 would produce.
        If String.IsNullOrEmpty(version) Then
            Return (bResult)
        End If

        If CompareVersion(version, CHK_PARAMETER_FILEVERSION) >= 0 Then
            Return (bResult)
        End If

        If deviceName <> CHK_DEVICE Then
            Return (bResult)
        End If

        For Each paramID As String In CHK_PARAM_ID
            If paramList.Contains(paramID) Then
                bResult = True
                Exit For
            End If
        Next

        Return (bResult)
    End Function

    Private mInvInfo As INVInfoClass

    Public Sub New(invInfo As INVInfoClass, paramList As ICollection(Of String), estimate As Boolean)
        InitializeComponent()

        mInvInfo = invInfo

        ' With no list supplied, every checked ID is shown.
        If paramList Is Nothing Then
            paramList = New List(Of String)(CHK_PARAM_ID)
        End If

        Using icon As New Icon(SystemIcons.Exclamation, 24, 24)
            Me.PictureBox1.Image = icon.ToBitmap
        End Using

        Me.DataGridView1.RowCount = 0

        ' Rows follow CHK_PARAM_ID order and skip IDs the caller did not pass.
        For Each paramID As String In CHK_PARAM_ID
            If Not paramList.Contains(paramID) Then Continue For
            Dim idx As Integer = mInvInfo.GetParamInfoIndex(paramID)
            Dim p As INVInfoClass.ParamInfoTbl = mInvInfo.INVInfo.ParamInfo(idx)
            Dim atr As ParameterAttribute
            ' In estimate mode, an invalid stored value is first reverse-converted with the unit
            ' forced to "V", and the result replaces UserValue before it is displayed.
            If estimate Then
                If Not p.ValidateValue(p.UserValue) Then
                    atr = New ParameterAttribute
                    atr.Name = p.Identifier
                    atr.Unit = "V"
                    atr.ByteLength = p.Size
                    Dim res() As Object = mInvInfo.ReverseExchangingDataFilter(atr, p.UserValue, p.EditValueConvertion)
                    p.UserValue = CDbl(res(0))
                End If
            End If
            atr = New ParameterAttribute
            atr.Name = p.Identifier
            atr.Unit = p.Unit
            atr.ByteLength = p.Size
            Dim objary() As Object = mInvInfo.ExchangingDataFilter(atr, p.UserValue, p.EditValueConvertion)
            ' When the filter returns more than two items and the second is a ParamInfoTbl, that
            ' converted table supplies the name, value, unit, default and range shown in the row.
            If objary.Length > 2 AndAlso TypeOf objary(1) Is INVInfoClass.ParamInfoTbl Then
                p = CType(objary(1), INVInfoClass.ParamInfoTbl)
            End If
            Dim rowIndex As Integer = Me.DataGridView1.Rows.Add(New String() {paramID, p.Name, p.GetUserValueStringCulture, p.Unit, p.DefaultValue.ToString(p.NumberFormat), p.GetRangeString})

            ' The highlight tests the forward-converted value, objary(0), not the raw UserValue.
            If Not p.ValidateValue(CDbl(objary(0))) Then
                Me.DataGridView1.Rows(rowIndex).Cells("ColumnValue").Style.BackColor = Color.Gold
            End If
        Next

    End Sub

    Private Sub ButtonSetDefault_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSetDefault.Click
        ' Defaults go in as the formatted strings already shown in the grid, so OK
        ' reverse-converts them like typed input. Clearing the colour treats defaults as in range.
        For Each row As DataGridViewRow In Me.DataGridView1.Rows
            row.Cells("ColumnValue").Value = row.Cells("ColumnDefault").Value
            row.Cells("ColumnValue").Style.BackColor = Color.Empty
        Next

    End Sub

    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
        ' Each row's displayed text is converted back through the row's unit and written directly
        ' into the shared mInvInfo table. The caller sees the edits once DialogResult is OK.
        For Each row As DataGridViewRow In Me.DataGridView1.Rows
            Dim paramID As String = CType(row.Cells("ColumnID").Value, String)
            Dim idx As Integer = mInvInfo.GetParamInfoIndex(paramID)
            Dim p As INVInfoClass.ParamInfoTbl = mInvInfo.INVInfo.ParamInfo(idx)
            Dim param As New ParameterAttribute
            param.Name = p.Identifier
            param.Unit = CType(row.Cells("ColumnUnit").Value, String)
            param.ByteLength = p.Size

            Dim objary() As Object = mInvInfo.ReverseExchangingDataFilter(param, row.Cells("ColumnValue").Value, p.EditValueConvertion)
            mInvInfo.INVInfo.ParamInfo(idx).UserValue = CDbl(objary(0))
        Next
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' This runs after CellValidating has accepted the text. A reverse-then-forward round trip
    ''' normalises the displayed value, and the colour is then recomputed.
    ''' </summary>
    Private Sub DataGridView1_CellValidated(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValidated
        Dim row As DataGridViewRow = DataGridView1.Rows(e.RowIndex)
        If row.Cells("ColumnValue").IsInEditMode Then
            Dim paramID As String = CType(row.Cells("ColumnID").Value, String)
            Dim idx As Integer = mInvInfo.GetParamInfoIndex(paramID)
            Dim p As INVInfoClass.ParamInfoTbl = mInvInfo.INVInfo.ParamInfo(idx)
            Dim param As New ParameterAttribute
            param.Name = p.Identifier
            param.Unit = CType(row.Cells("ColumnUnit").Value, String)
            param.ByteLength = p.Size

            Dim objary() As Object = mInvInfo.ReverseExchangingDataFilter(param, row.Cells("ColumnValue").Value, p.EditValueConvertion)
            If objary IsNot Nothing Then
                Dim dVal As Double = CDbl(objary(0))
                objary = mInvInfo.ExchangingDataFilter(param, dVal, p.EditValueConvertion)
                If objary IsNot Nothing AndAlso objary.Length > 2 AndAlso TypeOf objary(1) Is INVInfoClass.ParamInfoTbl Then
                    p = CType(objary(1), INVInfoClass.ParamInfoTbl)
                    row.Cells("ColumnValue").Value = p.GetUserValueStringCulture
                Else
                    ' Without a converted table, the value is formatted with the original
                    ' parameter's NumberFormat.
                    row.Cells("ColumnValue").Value = dVal.ToString(p.NumberFormat)
                End If
                If p.ValidateValue(CDbl(objary(0))) Then
                    row.Cells("ColumnValue").Style.BackColor = Color.Empty
                Else
                    row.Cells("ColumnValue").Style.BackColor = Color.Gold
                End If
            End If
        End If
    End Sub

    Private Sub DataGridView1_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        Dim row As DataGridViewRow = DataGridView1.Rows(e.RowIndex)
        If row.Cells("ColumnValue").IsInEditMode Then
            Dim dVal As Double
            ' TryParse uses the current culture. Cancelling keeps the editor open on the rejected
            ' text.
            If Not Double.TryParse(CType(e.FormattedValue, String), dVal) Then
                e.Cancel = True
                Return
            End If
            Dim paramID As String = CType(row.Cells("ColumnID").Value, String)
            Dim idx As Integer = mInvInfo.GetParamInfoIndex(paramID)
            Dim p As INVInfoClass.ParamInfoTbl = mInvInfo.INVInfo.ParamInfo(idx)
            Dim param As New ParameterAttribute
            param.Name = p.Identifier
            param.Unit = CType(row.Cells("ColumnUnit").Value, String)
            param.ByteLength = p.Size

            ' Text that parses as a number is still refused when the reverse filter returns
            ' Nothing.
            Dim objary() As Object = mInvInfo.ReverseExchangingDataFilter(param, e.FormattedValue, p.EditValueConvertion)
            If objary Is Nothing Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class
