' Shows a source and a destination inverter's parameters side by side in a grid and lets the user
' edit the destination values before accepting or cancelling the dialog. Load fills two info
' panels from each device's region, capacity and voltage parameters, takes a copy of the
' translator's quality map, then sets mGridDataRenewing and invalidates the form. OnPaint does the
' actual rebuild through ShowParameterData and then places the drop-down. Every edit (typed cell,
' drop-down choice, undo, redo) goes through ChangeSettingValue into the destination parameter and
' ends by setting the same flag, so the grid is rebuilt on the next paint. Header clicks switch
' the row order between a quality-priority order and the default order.
Imports Draviria.Inverter.INVInfoClass

Namespace Trans
Friend Class ParameterTranslatorForm

    '対象デバイスが海外地域のインバータの場合にパラメータ「C195：対象地域」の値が返されます。
    Private Const REGION_PARAM As String = "C195"

    '対象デバイスの容量の周波数に従い「C196：容量」の値が返されます。
    Private Const POWER_PARAM As String = "C196"

    '対象デバイスの容量の周波数に従い「C197：電圧・周波数」の値が返されます。
    Private Const VOLTAGE_PARAM As String = "C197"

    ''' <summary>
    ''' Shared with the caller: it supplies the source and destination parameter sets, the merged
    ''' key list and the per-parameter quality map, and handlers here write new quality values back
    ''' into it.
    ''' </summary>
    Private mParameterTranslator As ParameterTranslator

    ''' <summary>
    ''' VoltFirst moves the last character of the type label to the front; Normal leaves the label
    ''' as it is.
    ''' </summary>
    Public Enum ModelCodeMode
        Normal
        VoltFirst
    End Enum
    ''' <summary>
    ''' Both modes are read only in the Load handler, so they must be set before the form is shown.
    ''' </summary>
    Private mSrcModelCodeMode As ModelCodeMode = ModelCodeMode.Normal
    Private mDstModelCodeMode As ModelCodeMode = ModelCodeMode.Normal

    ''' <summary>
    ''' One recorded edit: Undo writes currentValue back into the parameter and Redo writes
    ''' nextValue again.
    ''' </summary>
    Private Class ValueChangeLog
        Friend parameterId As String
        Friend currentValue As String
        Friend nextValue As String

        Friend Sub New(ByVal id As String, ByVal cval As String, ByVal nval As String)
            parameterId = id
            currentValue = cval
            nextValue = nval
        End Sub
    End Class
    ''' <summary>
    ''' Undo holds applied edits and redo holds undone ones; any new edit empties the redo stack, so
    ''' history stays a single line.
    ''' </summary>
    Private mUndoStack As New Stack(Of ValueChangeLog)
    Private mRedoStack As New Stack(Of ValueChangeLog)

    ''' <summary>
    ''' Priority letter per parameter id from the last header click, reused by ShowParameterData to
    ''' rebuild the sort column after the rows are recreated; empty until the first header click.
    ''' </summary>
    Private mLastSortCode As IDictionary(Of String, String) = New Dictionary(Of String, String)
    ''' <summary>
    ''' Set by every handler that changes data to ask for a grid rebuild on the next paint; while it
    ''' is set, ShowMenuComboBox keeps the drop-down hidden.
    ''' </summary>
    Private mGridDataRenewing As Boolean = False
    ''' <summary>
    ''' Snapshot of the quality map as it was at Load; ids missing from it get an error marker on
    ''' their ID cell. ShowBackColor reads it, so it must exist before the first rebuild, which Load
    ''' guarantees by filling it before setting the rebuild flag.
    ''' </summary>
    Private mCopiedParameters As IDictionary(Of String, TransItem.QualityLevel)
    ''' <summary>
    ''' When set, the source device's name and model code are left blank in the info panel.
    ''' </summary>
    Private mSecretDevice As Boolean = False

    Friend Property SrcModelCodeMode() As ModelCodeMode
        Get
            Return mSrcModelCodeMode
        End Get
        Set(ByVal value As ModelCodeMode)
            mSrcModelCodeMode = value
        End Set
    End Property

    Friend Property DstModelCodeMode() As ModelCodeMode
        Get
            Return mDstModelCodeMode
        End Get
        Set(ByVal value As ModelCodeMode)
            mDstModelCodeMode = value
        End Set
    End Property

    Friend Property SecretDevice() As Boolean
        Get
            Return mSecretDevice
        End Get
        Set(ByVal value As Boolean)
            mSecretDevice = value
        End Set
    End Property

    Friend Sub New(ByVal translator As ParameterTranslator)
        mParameterTranslator = translator
        Me.InitializeComponent()

        ' Both stacks start empty, so neither menu item can be used yet.
        Me.ToolStripMenuItemUndo.Enabled = False
        Me.ToolStripMenuItemRedo.Enabled = False
    End Sub


    ''' <summary>
    ''' Empty labels are returned unchanged, which also keeps Substring from running on a
    ''' zero-length string. Example with VoltFirst: "XY2" becomes "2" &amp; "XY" = "2XY".
    ''' </summary>
    Private Function ConvertModelCode(ByVal mode As ModelCodeMode, ByVal label As String) As String
        Dim returnValue As String = label
        If label.Length > 0 Then
            Select Case mode
                Case ModelCodeMode.VoltFirst
                    returnValue = label.Substring(label.Length - 1) & label.Substring(0, label.Length - 1)
            End Select
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' The mode string picks the action and any other string returns False. The result is the
    ''' Boolean from SetUserValueCulture boxed as Object. Undo and Redo pop without checking the
    ''' stack, so they may only run while the matching menu item is enabled, and the Enabled states
    ''' set here keep that in step with the stack counts.
    ''' </summary>
    Private Function ChangeSettingValue(ByVal mode As String, ByVal id As String, ByVal cval As String, ByVal nval As String) As Object
        Dim userValue As Double
        Dim result As Boolean = False
        Select Case mode
            Case "New"
                Dim itm As New ValueChangeLog(id, cval, nval)
                Me.mUndoStack.Push(itm)
                ' A new edit makes the undone entries meaningless, so redo is cleared and
                ' disabled.
                Me.mRedoStack.Clear()
                Me.ToolStripMenuItemUndo.Enabled = True
                Me.ToolStripMenuItemRedo.Enabled = False

                Dim idx As Integer = Me.mParameterTranslator.DestinationParameter.GetParamInfoIndex(id)
                ' The text value is parsed and stored in the destination parameter, and its
                ' success flag becomes the return value.
                result = Me.mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(idx).SetUserValueCulture(nval, userValue)
                ' The relation id of the changed entry is passed on so parameters tied to it are
                ' updated too; Undo and Redo do the same after restoring a value.
                Me.mParameterTranslator.DestinationParameter.ChangeValueRelationID( _
                    Me.mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(idx).RelationID)
            Case "Undo"
                Dim itm As ValueChangeLog = Me.mUndoStack.Pop
                Me.mRedoStack.Push(itm)
                ' Undo stays enabled only while older entries remain.
                Me.ToolStripMenuItemUndo.Enabled = (Me.mUndoStack.Count > 0)
                Me.ToolStripMenuItemRedo.Enabled = True
                Dim idx As Integer = Me.mParameterTranslator.DestinationParameter.GetParamInfoIndex(itm.parameterId)
                ' Undo restores the value the parameter had before the edit.
                result = Me.mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(idx).SetUserValueCulture(itm.currentValue, userValue)
                Me.mParameterTranslator.DestinationParameter.ChangeValueRelationID(Me.mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(idx).RelationID)
            Case "Redo"
                Dim itm As ValueChangeLog = Me.mRedoStack.Pop
                Me.mUndoStack.Push(itm)
                Me.ToolStripMenuItemUndo.Enabled = True
                Me.ToolStripMenuItemRedo.Enabled = (Me.mRedoStack.Count > 0)
                Dim idx As Integer = Me.mParameterTranslator.DestinationParameter.GetParamInfoIndex(itm.parameterId)
                ' Redo applies the edited value again.
                result = Me.mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(idx).SetUserValueCulture(itm.nextValue, userValue)
                Me.mParameterTranslator.DestinationParameter.ChangeValueRelationID(Me.mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(idx).RelationID)
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Builds a sort key per row: a letter for priority plus the row's default order. Letters are a
    ''' for Bad, b for Warning, c for Confirmation, d for a value that differs from the default, f
    ''' otherwise, so an ascending sort lists the worst rows first and keeps their original order
    ''' within each letter. Example: a Warning row with default order "0012" gets "b0012". A quality
    ''' letter replaces "d"; Good leaves "d" or "f".
    ''' </summary>
    Private Sub MakeSortCode()
        Me.mLastSortCode.Clear()
        For Each row As DataGridViewRow In Me.DataGridView1.Rows
            Dim id As String = CStr(row.Cells(Me.ColumnDataID.Name).Value)
            Dim dst As INVInfoClass.ParamInfoTbl = Me.mParameterTranslator.DestinationParameterItem(id)

            Dim code As String = "f"
            ' Also tints the default-value cell to mark a changed value, the same as
            ' ShowBackColor.
            If row.Cells(Me.ColumnSettingValue.Name).Value <> row.Cells(Me.ColumnDefaultValue.Name).Value Then
                row.Cells(Me.ColumnDefaultValue.Name).Style.BackColor = Color.LightCyan
                code = "d"
            End If

            ' Quality is ignored for rows without a setting value, so such rows sort as changed or
            ' unchanged only.
            If Me.mParameterTranslator.Quality.ContainsKey(id) AndAlso _
                Not String.IsNullOrEmpty(row.Cells(Me.ColumnSettingValue.Name).Value) Then
                Select Case Me.mParameterTranslator.Quality(id)
                    Case TransItem.QualityLevel.Good
                    Case TransItem.QualityLevel.Confirmation
                        code = "c"
                    Case TransItem.QualityLevel.Warning
                        code = "b"
                    Case TransItem.QualityLevel.Bad
                        code = "a"
                End Select
            End If
            row.Cells(Me.ColumnSortOrder.Name).Value = code & row.Cells(Me.ColumnDefaultSortOrder.Name).Value
            Me.mLastSortCode.Add(id, code)
        Next
    End Sub

    ''' <summary>
    ''' Colour rule for the setting cell: cyan when the value differs from the default, then
    ''' overridden by the quality colour (yellow-green Confirmation, gold Warning, red Bad); Good
    ''' keeps the cyan or no colour. Rows with no setting value just clear the colour and return
    ''' early, so they never get the not-copied marker.
    ''' </summary>
    Private Sub ShowBackColor(ByVal row As DataGridViewRow)
        Dim cellColor As Color = Color.Empty
        Dim id As String = CStr(row.Cells(Me.ColumnDataID.Name).Value)
        If String.IsNullOrEmpty(row.Cells(Me.ColumnSettingValue.Name).Value) Then
            row.Cells(Me.ColumnSettingValue.Name).Style.BackColor = cellColor
            Exit Sub
        Else
            If row.Cells(Me.ColumnSettingValue.Name).Value <> row.Cells(Me.ColumnDefaultValue.Name).Value Then
                row.Cells(Me.ColumnDefaultValue.Name).Style.BackColor = Color.LightCyan
                cellColor = Color.LightCyan
            Else
                row.Cells(Me.ColumnDefaultValue.Name).Style.BackColor = Color.Empty
            End If
            If Me.mParameterTranslator.Quality.ContainsKey(id) Then
                Select Case Me.mParameterTranslator.Quality(id)
                    Case TransItem.QualityLevel.Good
                    Case TransItem.QualityLevel.Confirmation
                        cellColor = Color.GreenYellow
                    Case TransItem.QualityLevel.Warning
                        cellColor = Color.Gold
                    Case TransItem.QualityLevel.Bad
                        cellColor = Color.Red
                End Select
            End If
        End If
        ' Parameters absent from the Load-time quality snapshot get an error marker on their ID
        ' cell with the resource text.
        If Me.mCopiedParameters.ContainsKey(id) Then
            row.Cells(Me.ColumnDataID.Name).ErrorText = Nothing
        Else
            row.Cells(Me.ColumnDataID.Name).ErrorText = My.Resources.Strings.TranslationExceptFromCopy
        End If

        row.Cells(Me.ColumnSettingValue.Name).Style.BackColor = cellColor
    End Sub

    ''' <summary>
    ''' The Do...Loop is a block that can be left early: each Exit Do falls through to hiding the
    ''' drop-down, and only the complete path leaves by Exit Sub with it shown. It appears only for
    ''' a non-empty setting cell whose destination parameter is ReadWrite and not shown as a
    ''' SimpleValue, and only while no rebuild is pending.
    ''' </summary>
    Private Sub ShowMenuComboBox()
        Do
            If Me.mGridDataRenewing Then Exit Do
            If IsNothing(Me.DataGridView1.CurrentCell) Then Exit Do
            If String.IsNullOrEmpty(Me.DataGridView1.CurrentCell.Value) Then Exit Do

            Dim cidx As Integer = Me.DataGridView1.CurrentCell.ColumnIndex
            Dim ridx As Integer = Me.DataGridView1.CurrentCell.RowIndex
            If cidx <> Me.DataGridView1.Rows(ridx).Cells(Me.ColumnSettingValue.Name).ColumnIndex Then Exit Do

            Dim id As String = CStr(Me.DataGridView1.Rows(ridx).Cells(Me.ColumnDataID.Name).Value)
            Dim p As ParamInfoTbl = Me.mParameterTranslator.DestinationParameterItem(id)
            If Not IsNothing(p) Then
                If p.AccessType <> "ReadWrite" Then Exit Do
                If p.DisplayKind = "SimpleValue" Then Exit Do
            Else
                Exit Do
            End If

            ' The cell's top-left corner is found by adding row heights from the first visible row
            ' down to the current one (or subtracting them when the current row is scrolled above
            ' it), and likewise column widths. Example: header 20, first visible row 3, current
            ' row 5, rows 22 high gives Y = 21 + 22 + 22 = 65.
            Dim pt As New Point
            pt.X = 1
            pt.Y = Me.DataGridView1.ColumnHeadersHeight + 1
            For i As Integer = Me.DataGridView1.FirstDisplayedScrollingRowIndex To ridx - 1
                pt.Y += Me.DataGridView1.Item(cidx, i).Size.Height
            Next
            For i As Integer = ridx To Me.DataGridView1.FirstDisplayedScrollingRowIndex - 1
                pt.Y -= Me.DataGridView1.Item(cidx, i).Size.Height
            Next
            For i As Integer = Me.DataGridView1.FirstDisplayedScrollingColumnIndex To cidx - 1
                pt.X += Me.DataGridView1.Item(i, ridx).Size.Width
            Next
            For i As Integer = cidx To Me.DataGridView1.FirstDisplayedScrollingColumnIndex - 1
                pt.X -= Me.DataGridView1.Item(i, ridx).Size.Width
            Next
            ' A cell that is partly scrolled out, or under the header, hides the drop-down instead
            ' of drawing it outside the grid.
            If pt.X < 1 Or Me.DataGridView1.Item(cidx, ridx).Size.Width + pt.X > Me.DataGridView1.Width Or _
                    Me.DataGridView1.ColumnHeadersHeight + 1 > pt.Y Or _
                    Me.DataGridView1.Item(cidx, ridx).Size.Height + pt.Y > Me.DataGridView1.Height Then Exit Do

            ' The grid-relative point goes through screen coordinates into the form's client
            ' coordinates, which is where the drop-down's Location is applied.
            pt = Me.DataGridView1.PointToScreen(pt)
            pt = Me.PointToClient(pt)

            Me.ComboBox1.Items.Clear()
            Me.ComboBox1.Items.AddRange(Me.mParameterTranslator.DestinationParameter.GetSelectableMenuLabelList(id))
            Me.ComboBox1.Location = pt
            Me.ComboBox1.Size = Me.DataGridView1.Item(cidx, ridx).Size
            Me.ComboBox1.Text = CStr(Me.DataGridView1.Item(cidx, ridx).Value)
            ' The combo's Name carries the parameter id from the row's first column, which
            ' SelectionChangeCommitted reads to know which parameter to change.
            Me.ComboBox1.Name = CStr(Me.DataGridView1.Item(0, ridx).Value)
            Me.ComboBox1.Visible = True
            Exit Sub
        Loop
        Me.ComboBox1.Visible = False
    End Sub

    ''' <summary>
    ''' Rebuilds every row from the current parameter values. It remembers the current cell and
    ''' whether the priority sort was active, returns to default order and clears the grid, adds one
    ''' row per merged key that is visible and writable on either side, then restores the sort and
    ''' the current cell.
    ''' </summary>
    Private Sub ShowParameterData(ByVal srcInv As INVInfoClass, ByVal dstInv As INVInfoClass)
        Dim currentColumnIndex As Integer = 0
        Dim currentRowIndex As Integer = 0
        If Not IsNothing(Me.DataGridView1.CurrentCell) Then
            currentColumnIndex = Me.DataGridView1.CurrentCell.ColumnIndex
            currentRowIndex = Me.DataGridView1.CurrentCell.RowIndex
        End If

        Dim col As DataGridViewColumn = Me.DataGridView1.Columns(Me.ColumnSettingValue.Name)
        Dim dfcol As DataGridViewColumn = Me.DataGridView1.Columns(Me.ColumnDefaultSortOrder.Name)
        ' The priority sort is detected only through the glyph on the setting-value column, so it
        ' is noted here before the glyph is cleared.
        Dim sort As SortOrder = col.HeaderCell.SortGlyphDirection
        Me.DataGridView1.Sort(dfcol, System.ComponentModel.ListSortDirection.Ascending)
        col.HeaderCell.SortGlyphDirection = SortOrder.None
        Me.DataGridView1.RowCount = 0

        Dim keyList As IList(Of String) = Me.mParameterTranslator.MergedParameterList

        For i As Integer = 0 To keyList.Count - 1
            Dim key As String = keyList(i)
            Dim s As ParamInfoTbl = Me.mParameterTranslator(key)
            Dim d As ParamInfoTbl = Me.mParameterTranslator.DestinationParameterItem(key)

            ' Array slots follow the grid's column order because Rows.Add fills cells by position:
            ' 0 id, 1 source name, 2 source value with unit, 3 destination value, 4 unit, 5
            ' default, 6 range, 7 destination name, 8 default sort key, 9 priority sort key.
            Dim strl(9) As String
            Dim srcVisible As Boolean = False
            Dim dstVisible As Boolean = False

            ' Zero padding makes text order match numeric order, for example 7 gives "0007", which
            ' sorts before "0012".
            strl(8) = i.ToString("0000")
            'old column
            If Not IsNothing(s) AndAlso s.Visible AndAlso s.Write Then
                Dim p As New ParameterAttribute
                p.Name = s.Identifier
                p.Unit = s.Unit
                p.ByteLength = s.Size
                Dim rc As Object() = srcInv.ExchangingDataFilter(p, _
                                                                 CObj(s.UserValue), _
                                                                 s.EditValueConvertion)
                ' When the filter returns more than two elements with a parameter table in slot 1,
                ' that table replaces the one used for display.
                If rc.Length > 2 AndAlso TypeOf rc(1) Is INVInfoClass.ParamInfoTbl Then
                    s = CType(rc(1), INVInfoClass.ParamInfoTbl)
                End If

                strl(0) = s.Identifier
                strl(1) = s.Name
                strl(2) = s.GetUserValueStringCulture() & " " & s.Unit
                srcVisible = True
            End If

            'new column
            If Not IsNothing(d) AndAlso d.Visible AndAlso d.Write Then
                Dim p As New ParameterAttribute
                p.Name = d.Identifier
                p.Unit = d.Unit
                p.ByteLength = d.Size
                Dim rc As Object() = dstInv.ExchangingDataFilter(p, _
                                                                 CObj(d.UserValue), _
                                                                 d.EditValueConvertion)
                If rc.Length > 2 AndAlso TypeOf rc(1) Is INVInfoClass.ParamInfoTbl Then
                    d = CType(rc(1), INVInfoClass.ParamInfoTbl)
                End If

                ' The destination id overwrites the source id in slot 0; both come from the same
                ' key.
                strl(0) = d.Identifier
                strl(3) = d.GetUserValueStringCulture()
                strl(4) = d.Unit
                strl(5) = d.GetDefaultValueStringCulture()
                strl(6) = d.GetRangeString()
                strl(7) = d.Name
                dstVisible = True
            End If
            ' Without an earlier header click no code exists, and the priority key stays empty.
            If Me.mLastSortCode.ContainsKey(key) Then
                strl(9) = Me.mLastSortCode(key) & i.ToString("0000")
            End If
            If srcVisible Or dstVisible Then
                Dim rowIndex As Integer = Me.DataGridView1.Rows.Add(strl)

                Dim row As DataGridViewRow = Me.DataGridView1.Rows(rowIndex)
                Me.ShowBackColor(row)
            End If
        Next

        ' The priority sort is reapplied only when it was active before the rebuild, with its
        ' glyph restored.
        If sort = SortOrder.Ascending Then
            Dim sortCol As DataGridViewColumn = Me.DataGridView1.Columns(Me.ColumnSortOrder.Name)
            Me.DataGridView1.Sort(sortCol, System.ComponentModel.ListSortDirection.Ascending)
            col.HeaderCell.SortGlyphDirection = SortOrder.Ascending
        End If

        ' Clamped so a shorter grid does not leave the old row index past the last row.
        currentRowIndex = Math.Min(Me.DataGridView1.RowCount - 1, currentRowIndex)
        Me.DataGridView1.CurrentCell = Me.DataGridView1.Item(currentColumnIndex, currentRowIndex)
    End Sub

    ''' <summary>
    ''' Reads capacity (C196), voltage and frequency (C197) and region (C195) from each device,
    ''' builds a model code as class name, a dash and the type label converted by the side's mode,
    ''' and takes the help text for each value. Both panels are filled from one resource template,
    ''' then the quality snapshot is taken and the first grid fill is requested.
    ''' </summary>
    Private Sub ParameterTranslatorForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim srcInv As INVInfoClass = Me.mParameterTranslator.SourceParameter
        Dim dstInv As INVInfoClass = Me.mParameterTranslator.DestinationParameter

        Dim dstRegion As Integer
        Dim dstPower As Integer
        Dim dstVoltage As Integer
        Dim dstId As String
        Dim dstModelCode As String
        Dim dstRegionHelp As String
        Dim dstPowerHelp As String
        Dim dstVoltageHelp As String

        Dim srcRegion As Integer
        Dim srcPower As Integer
        Dim srcVoltage As Integer
        Dim srcId As String
        Dim srcModelCode As String
        Dim srcRegionHelp As String
        Dim srcPowerHelp As String
        Dim srcVoltageHelp As String

        Dim powerIdx As Integer
        Dim voltageIdx As Integer
        Dim regionIdx As Integer
        powerIdx = srcInv.GetParamInfoIndex(POWER_PARAM)
        srcPower = CInt(srcInv.INVInfo.ParamInfo(powerIdx).UserValue)
        voltageIdx = srcInv.GetParamInfoIndex(VOLTAGE_PARAM)
        srcVoltage = CInt(srcInv.INVInfo.ParamInfo(voltageIdx).UserValue)
        regionIdx = srcInv.GetParamInfoIndex(REGION_PARAM)
        srcRegion = CInt(srcInv.INVInfo.ParamInfo(regionIdx).UserValue)

        srcId = srcInv.DeviceName
        srcModelCode = srcInv.INVInfo.InvClass & "-" & Me.ConvertModelCode(Me.mSrcModelCodeMode, srcInv.GetInvType(srcPower, srcVoltage))

        srcPowerHelp = srcInv.INVInfo.ParamInfo(powerIdx).GetValuesHelp(srcPower)
        srcVoltageHelp = srcInv.INVInfo.ParamInfo(voltageIdx).GetValuesHelp(srcVoltage)
        srcRegionHelp = srcInv.INVInfo.ParamInfo(regionIdx).GetValuesHelp(srcRegion)

        If Me.mSecretDevice Then
            srcId = String.Empty
            srcModelCode = String.Empty
        End If

        powerIdx = dstInv.GetParamInfoIndex(POWER_PARAM)
        dstPower = CInt(dstInv.INVInfo.ParamInfo(powerIdx).UserValue)
        voltageIdx = dstInv.GetParamInfoIndex(VOLTAGE_PARAM)
        dstVoltage = CInt(dstInv.INVInfo.ParamInfo(voltageIdx).UserValue)
        regionIdx = dstInv.GetParamInfoIndex(REGION_PARAM)
        dstRegion = CInt(dstInv.INVInfo.ParamInfo(regionIdx).UserValue)

        dstId = dstInv.DeviceName
        dstModelCode = dstInv.INVInfo.InvClass & "-" & Me.ConvertModelCode(Me.mDstModelCodeMode, dstInv.GetInvType(dstPower, dstVoltage))

        dstPowerHelp = dstInv.INVInfo.ParamInfo(powerIdx).GetValuesHelp(dstPower)
        dstVoltageHelp = dstInv.INVInfo.ParamInfo(voltageIdx).GetValuesHelp(dstVoltage)
        dstRegionHelp = dstInv.INVInfo.ParamInfo(regionIdx).GetValuesHelp(dstRegion)

        Dim helpMessage As String = My.Resources.Strings.DeviceTypeInformation
        ' The template marks label and value with "=" and line ends with ";"; they become a tab
        ' and a carriage return, and the 160 tab stop lines the values up. Placeholders 0 to 4
        ' take id, model code, voltage help, power help and region help.
        helpMessage = helpMessage.Replace("=", ControlChars.Tab)
        helpMessage = helpMessage.Replace(";", ControlChars.Cr)
        Me.RichTextBox1.Text = String.Empty
        Me.RichTextBox1.SelectionIndent = 5
        Me.RichTextBox1.SelectionTabs = New Integer() {160}
        Me.RichTextBox1.SelectedText = String.Format(helpMessage, _
                                                     srcId, _
                                                     srcModelCode, _
                                                     srcVoltageHelp, _
                                                     srcPowerHelp, _
                                                     srcRegionHelp)

        Me.RichTextBox2.Text = String.Empty
        Me.RichTextBox2.SelectionIndent = 5
        Me.RichTextBox2.SelectionTabs = New Integer() {160}
        Me.RichTextBox2.SelectedText = String.Format(helpMessage, _
                                                     dstId, _
                                                     dstModelCode, _
                                                     dstVoltageHelp, _
                                                     dstPowerHelp, _
                                                     dstRegionHelp)

        ' A new dictionary built from the quality map, so later quality changes made by edits do
        ' not change which parameters count as copied.
        Me.mCopiedParameters = New Dictionary(Of String, TransItem.QualityLevel)(Me.mParameterTranslator.Quality)
        ' The first grid fill happens in OnPaint, not here.
        Me.mGridDataRenewing = True
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' This and the next three handlers move the drop-down to the current cell, or hide it,
    ''' whenever the cell, the scroll position, a column width or the header height changes.
    ''' </summary>
    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged
        Me.ShowMenuComboBox()
    End Sub

    Private Sub DataGridView1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles DataGridView1.Scroll
        Me.ShowMenuComboBox()
    End Sub

    Private Sub DataGridView1_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridView1.ColumnWidthChanged
        Me.ShowMenuComboBox()
    End Sub

    Private Sub DataGridView1_ColumnHeadersHeightChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.ColumnHeadersHeightChanged
        Me.ShowMenuComboBox()
    End Sub

    ''' <summary>
    ''' Acts only while the setting cell is still in edit mode, and an empty value is ignored. Text
    ''' that is not a number or lies outside the Int64 range only triggers a rebuild, which shows
    ''' the stored value again. Otherwise the displayed value is turned back into a stored value,
    ''' recorded as a new edit, filtered forward again and checked to set the row's quality.
    ''' </summary>
    Private Sub DataGridView1_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValidated
        Dim row As DataGridViewRow = Me.DataGridView1.Rows(e.RowIndex)

        If row.Cells(Me.ColumnSettingValue.Name).IsInEditMode Then
            If String.IsNullOrEmpty(row.Cells(Me.ColumnSettingValue.Name).Value) Then
                Exit Sub
            End If

            Dim wv As Double = 0
            ' Example: "abc" fails to parse, and 1E+20 is above Int64.MaxValue, so both are
            ' rejected.
            If Not Double.TryParse(row.Cells(Me.ColumnSettingValue.Name).Value, wv) _
                    OrElse (wv > Int64.MaxValue _
                    Or wv < Int64.MinValue) Then
                Me.mGridDataRenewing = True
                Me.Invalidate()
                Exit Sub
            End If

            Dim itemId As String = CStr(row.Cells(Me.ColumnDataID.Name).Value)
            Dim dIdx As Integer = Me.mParameterTranslator.DestinationParameter.GetParamInfoIndex(itemId)
            Dim d As INVInfoClass.ParamInfoTbl = Me.mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(dIdx)

            Dim at As New ParameterAttribute
            Dim rc As Object()

            at.Name = d.Identifier
            at.Unit = CStr(row.Cells(Me.ColumnUnit.Name).Value)
            at.ByteLength = d.Size
            ' Turns the displayed value and unit back into the stored form; its first element is
            ' parsed as the new raw value.
            rc = Me.mParameterTranslator.DestinationParameter.ReverseExchangingDataFilter(at, _
                                                                                          row.Cells(Me.ColumnSettingValue.Name).Value, _
                                                                                          d.EditValueConvertion)
            If Not IsNothing(rc) AndAlso Double.TryParse(CStr(rc(0)), wv) Then
                ' The history records the raw stored values before and after, as text.
                Dim result As Boolean = CBool(Me.ChangeSettingValue("New", itemId, d.UserValue.ToString, wv.ToString))
                d = Me.mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(dIdx)
                ' The new raw value is filtered forward again so validation uses the same form
                ' that is displayed.
                rc = Me.mParameterTranslator.DestinationParameter.ExchangingDataFilter(at, wv, _
                                                                                       d.EditValueConvertion)
                If Not IsNothing(rc) AndAlso rc.Length > 2 AndAlso TypeOf rc(1) Is INVInfoClass.ParamInfoTbl Then
                    d = CType(rc(1), INVInfoClass.ParamInfoTbl)
                End If
                ' Any accepted edit replaces the earlier quality with Good or Warning, so Bad and
                ' Confirmation markers are cleared once the user sets a value.
                If d.ValidateValue(CDbl(rc(0))) Then
                    Me.mParameterTranslator.Quality(itemId) = TransItem.QualityLevel.Good
                Else
                    Me.mParameterTranslator.Quality(itemId) = TransItem.QualityLevel.Warning
                End If
            End If
            Me.mGridDataRenewing = True
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The combo's Name holds the parameter id. The old value is recorded as display text and the
    ''' new one is the chosen label, and validation checks the stored UserValue directly, with no
    ''' filter.
    ''' </summary>
    Private Sub ComboBox1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectionChangeCommitted
        Dim combo As System.Windows.Forms.ComboBox = CType(sender, System.Windows.Forms.ComboBox)
        Dim itemId As String = combo.Name
        Dim dIdx As Integer = Me.mParameterTranslator.DestinationParameter.GetParamInfoIndex(itemId)
        Dim d As INVInfoClass.ParamInfoTbl = Me.mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(dIdx)

        Dim result As Boolean = CBool(Me.ChangeSettingValue("New", itemId, d.GetUserValueStringCulture(), CStr(combo.SelectedItem)))
        d = Me.mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(dIdx)
        If d.ValidateValue(d.UserValue) Then
            Me.mParameterTranslator.Quality(itemId) = TransItem.QualityLevel.Good
        Else
            Me.mParameterTranslator.Quality(itemId) = TransItem.QualityLevel.Warning
        End If
        Me.mGridDataRenewing = True
        Me.Invalidate()
    End Sub

    Private Sub DataGridView1_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick
        ' Priority codes are recomputed on every header click, before the column is checked, so
        ' they match the values shown at that moment.
        Me.MakeSortCode()

        Dim col As DataGridViewColumn = Me.DataGridView1.Columns(e.ColumnIndex)
        If col.SortMode = DataGridViewColumnSortMode.NotSortable Then Exit Sub

        Dim currentSeachCol As DataGridViewColumn = Me.DataGridView1.Columns(ColumnSortOrder.Name)
        Dim defaultSearchCol As DataGridViewColumn = Me.DataGridView1.Columns(ColumnDefaultSortOrder.Name)

        ' Any sortable header toggles between the priority order and the default order, with the
        ' glyph on the clicked column. After a rebuild only a glyph on the setting-value column
        ' brings the priority sort back.
        If IsNothing(Me.DataGridView1.SortedColumn) OrElse Me.DataGridView1.SortedColumn.Equals(defaultSearchCol) Then
            Me.DataGridView1.Sort(currentSeachCol, System.ComponentModel.ListSortDirection.Ascending)
            col.HeaderCell.SortGlyphDirection = SortOrder.Ascending
        Else
            Me.DataGridView1.Sort(defaultSearchCol, System.ComponentModel.ListSortDirection.Ascending)
            col.HeaderCell.SortGlyphDirection = SortOrder.None
        End If

        ' Sorting moves the current cell's row, so the drop-down is placed again.
        Me.ShowMenuComboBox()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Closes without asking; the caller reads DialogResult to discard the changes.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The result is accepted only after confirmation, and the second button is the default so
        ' Enter cancels.
        If MessageBox.Show(Me, _
                           My.Resources.Strings.TranslationResultQuery, _
                           My.Resources.Strings.Confirmation, _
                           MessageBoxButtons.OKCancel, _
                           MessageBoxIcon.Asterisk, _
                           MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub ToolStripMenuItemUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemUndo.Click
        ' Runs only while the menu item is enabled, which means the undo stack has an entry.
        Me.ChangeSettingValue("Undo", Nothing, Nothing, Nothing)
        Me.mGridDataRenewing = True
        Me.Invalidate()
    End Sub

    Private Sub ToolStripMenuItemRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRedo.Click
        ' Runs only while the menu item is enabled, which means the redo stack has an entry.
        Me.ChangeSettingValue("Redo", Nothing, Nothing, Nothing)
        Me.mGridDataRenewing = True
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Rebuilding during paint merges several change requests into one rebuild. The flag is cleared
    ''' before ShowMenuComboBox runs because that method does nothing while a rebuild is pending,
    ''' and the cell changes made during the rebuild also reach it while the flag is still set.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Me.mGridDataRenewing Then
            Me.ShowParameterData(Me.mParameterTranslator.SourceParameter, Me.mParameterTranslator.DestinationParameter)
            Me.mGridDataRenewing = False
            Me.ShowMenuComboBox()
        End If
        MyBase.OnPaint(e)
    End Sub

End Class
End Namespace
