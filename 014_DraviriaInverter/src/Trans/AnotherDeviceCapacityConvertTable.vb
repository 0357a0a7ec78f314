' Maps a capacity code on the destination inverter model to the capacity code to use on a source
' model, for moving settings between models. The shared constructor builds three static tables
' once, one per supported source family. Each row pairs a destination code and kW rating with a
' source code to apply. getSourceDeviceCapacityCode picks a table by the destination and source
' name strings and hands it to getApplyCapacityCode. That function searches the table for the
' destination code and writes the result through a ByRef argument. Only one destination name is
' recognised, and every unmatched case returns False without writing the output.
Option Strict Off
Option Explicit On

Namespace Trans
<System.Runtime.InteropServices.ComVisible(False)> Public Class AnotherDeviceCapacityConvertTable
    ' 機種間移植をする場合の容量コード換算処理

    Public Class TableItem
        ''' <summary>
        ''' Only the constructor writes these fields in this class, and the read-only properties
        ''' expose them, so a table row does not change once built here.
        ''' </summary>
        Protected mDstCapacityCode As Integer
        Protected mDstCapacity_kW As Single
        Protected mSrcCapacityCode As Integer
        Protected mSrcCapacity_kW As Single
        Protected mApplyCapacityCode As Integer
        Protected mApplyCapacity_kW As Single

        Public ReadOnly Property DstCapacityCode() As Integer
            Get
                Return mDstCapacityCode
            End Get
        End Property
        Public ReadOnly Property DstCapacity_kW() As Single
            Get
                Return mDstCapacity_kW
            End Get
        End Property
        Public ReadOnly Property SrcCapacityCode() As Integer
            Get
                Return mSrcCapacityCode
            End Get
        End Property
        Public ReadOnly Property SrcCapacity_kW() As Single
            Get
                Return mSrcCapacity_kW
            End Get
        End Property
        Public ReadOnly Property ApplyCapacityCode() As Integer
            Get
                Return mApplyCapacityCode
            End Get
        End Property
        Public ReadOnly Property ApplyCapacity_kW() As Single
            Get
                Return mApplyCapacity_kW
            End Get
        End Property

        ''' <summary>
        ''' Arguments come in three groups (destination, paired source, applied source), each as
        ''' code then kW. The table literals below depend on this positional order.
        ''' </summary>
        Public Sub New(ByVal dstCapacityCode As Integer, ByVal dstCapacity_kW As Single, ByVal srcCapacityCode As Integer, ByVal srcCapacity_kW As Single, ByVal applyCapacityCode As Integer, ByVal applyCapacity_kW As Single)
            mDstCapacityCode = dstCapacityCode
            mDstCapacity_kW = dstCapacity_kW
            mSrcCapacityCode = srcCapacityCode
            mSrcCapacity_kW = srcCapacity_kW
            mApplyCapacityCode = applyCapacityCode
            mApplyCapacity_kW = applyCapacity_kW
        End Sub
    End Class

    ''' <summary>
    ''' Each field holds one table, assigned once by the shared constructor. The lookup treats a
    ''' Nothing table as a failed lookup.
    ''' </summary>
    Private Shared mConvertTable_SJ_P1_For_SJ700D_3() As TableItem
    Private Shared mConvertTable_SJ_P1_For_L700() As TableItem
    Private Shared mConvertTable_SJ_P1_For_SJ700B() As TableItem

    ''' <summary>
    ''' Rows with a paired source use the same kW on both sides. The other rows apply the nearest
    ''' lower source rating: for example, destination 8 (3.0 kW) applies source 4 (2.2 kW). Ratings
    ''' above 400 kW clamp to code 26. The first row has destination -1, which the lookup rejects,
    ''' so its source code 0 (0.2 kW) is never returned. Destination codes 0 and 1 have no row, so
    ''' they fail.
    ''' </summary>
    Private Shared Sub initConvertTable_SJ_P1_For_SJ700D_3(ByRef rConvertTable() As TableItem)
        rConvertTable = New TableItem() _
        { _
        New TableItem(-1, 0.0!, 0, 0.2!, -1, 0.0!), _
        New TableItem(2, 0.4!, 1, 0.4!, 1, 0.4!), _
        New TableItem(3, 0.5!, -1, 0.0!, 1, 0.4!), _
        New TableItem(4, 0.75!, 2, 0.75!, 2, 0.75!), _
        New TableItem(5, 1.1!, -1, 0.0!, 2, 0.75!), _
        New TableItem(6, 1.5!, 3, 1.5!, 3, 1.5!), _
        New TableItem(7, 2.2!, 4, 2.2!, 4, 2.2!), _
        New TableItem(8, 3.0!, -1, 0.0!, 4, 2.2!), _
        New TableItem(9, 3.7!, 5, 3.7!, 5, 3.7!), _
        New TableItem(10, 4.0!, -1, 0.0!, 5, 3.7!), _
        New TableItem(11, 5.5!, 6, 5.5!, 6, 5.5!), _
        New TableItem(12, 7.5!, 7, 7.5!, 7, 7.5!), _
        New TableItem(13, 11.0!, 8, 11.0!, 8, 11.0!), _
        New TableItem(14, 15.0!, 9, 15.0!, 9, 15.0!), _
        New TableItem(15, 18.5!, 10, 18.5!, 10, 18.5!), _
        New TableItem(16, 22.0!, 11, 22.0!, 11, 22.0!), _
        New TableItem(17, 30.0!, 12, 30.0!, 12, 30.0!), _
        New TableItem(18, 37.0!, 13, 37.0!, 13, 37.0!), _
        New TableItem(19, 45.0!, 14, 45.0!, 14, 45.0!), _
        New TableItem(20, 55.0!, 15, 55.0!, 15, 55.0!), _
        New TableItem(21, 75.0!, 16, 75.0!, 16, 75.0!), _
        New TableItem(22, 90.0!, 17, 90.0!, 17, 90.0!), _
        New TableItem(23, 110.0!, 18, 110.0!, 18, 110.0!), _
        New TableItem(24, 132.0!, 19, 132.0!, 19, 132.0!), _
        New TableItem(25, 150.0!, -1, 0.0!, 19, 132.0!), _
        New TableItem(26, 160.0!, 20, 160.0!, 20, 160.0!), _
        New TableItem(27, 180.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(28, 185.0!, 21, 185.0!, 21, 185.0!), _
        New TableItem(29, 200.0!, -1, 0.0!, 21, 185.0!), _
        New TableItem(30, 220.0!, 22, 220.0!, 22, 220.0!), _
        New TableItem(31, 250.0!, 23, 250.0!, 23, 250.0!), _
        New TableItem(32, 280.0!, -1, 0.0!, 23, 250.0!), _
        New TableItem(33, 300.0!, -1, 0.0!, 23, 250.0!), _
        New TableItem(34, 315.0!, 24, 315.0!, 24, 315.0!), _
        New TableItem(35, 340.0!, -1, 0.0!, 24, 315.0!), _
        New TableItem(36, 355.0!, 25, 355.0!, 25, 355.0!), _
        New TableItem(37, 400.0!, 26, 400.0!, 26, 400.0!), _
        New TableItem(38, 450.0!, -1, 0.0!, 26, 400.0!), _
        New TableItem(39, 500.0!, -1, 0.0!, 26, 400.0!)}
    End Sub

    ''' <summary>
    ''' Here the paired source rating is one step above the destination rating, for example
    ''' destination 12 (7.5 kW) with source 8 (11 kW). Every destination below 7.5 kW also applies
    ''' code 8, and every destination above 132 kW applies code 20 (160 kW), so results stay inside
    ''' the source range of 11 to 160 kW.
    ''' </summary>
    Private Shared Sub initConvertTable_SJ_P1_For_L700(ByRef rConvertTable() As TableItem)
        rConvertTable = New TableItem() _
        { _
        New TableItem(-1, 0.0!, -1, 0.0!, -1, 0.0!), _
        New TableItem(2, 0.4!, -1, 0.0!, 8, 11.0!), _
        New TableItem(3, 0.5!, -1, 0.0!, 8, 11.0!), _
        New TableItem(4, 0.75!, -1, 0.0!, 8, 11.0!), _
        New TableItem(5, 1.1!, -1, 0.0!, 8, 11.0!), _
        New TableItem(6, 1.5!, -1, 0.0!, 8, 11.0!), _
        New TableItem(7, 2.2!, -1, 0.0!, 8, 11.0!), _
        New TableItem(8, 3.0!, -1, 0.0!, 8, 11.0!), _
        New TableItem(9, 3.7!, -1, 0.0!, 8, 11.0!), _
        New TableItem(10, 4.0!, -1, 0.0!, 8, 11.0!), _
        New TableItem(11, 5.5!, -1, 0.0!, 8, 11.0!), _
        New TableItem(12, 7.5!, 8, 11.0!, 8, 11.0!), _
        New TableItem(13, 11.0!, 9, 15.0!, 9, 15.0!), _
        New TableItem(14, 15.0!, 10, 18.5!, 10, 18.5!), _
        New TableItem(15, 18.5!, 11, 22.0!, 11, 22.0!), _
        New TableItem(16, 22.0!, 12, 30.0!, 12, 30.0!), _
        New TableItem(17, 30.0!, 13, 37.0!, 13, 37.0!), _
        New TableItem(18, 37.0!, 14, 45.0!, 14, 45.0!), _
        New TableItem(19, 45.0!, 15, 55.0!, 15, 55.0!), _
        New TableItem(20, 55.0!, 16, 75.0!, 16, 75.0!), _
        New TableItem(21, 75.0!, 17, 90.0!, 17, 90.0!), _
        New TableItem(22, 90.0!, 18, 110.0!, 18, 110.0!), _
        New TableItem(23, 110.0!, 19, 132.0!, 19, 132.0!), _
        New TableItem(24, 132.0!, 20, 160.0!, 20, 160.0!), _
        New TableItem(25, 150.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(26, 160.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(27, 180.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(28, 185.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(29, 200.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(30, 220.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(31, 250.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(32, 280.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(33, 300.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(34, 315.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(35, 340.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(36, 355.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(37, 400.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(38, 450.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(39, 500.0!, -1, 0.0!, 20, 160.0!)}
    End Sub


    ''' <summary>
    ''' The paired source rating is one step above the destination rating, for example destination 4
    ''' (0.75 kW) with source 3 (1.5 kW). Unpaired rows apply the next higher source rating:
    ''' destination 5 (1.1 kW) applies 3 (1.5 kW), and destination 2 (0.4 kW) applies 2 (0.75 kW).
    ''' Destinations above 132 kW all apply code 20 (160 kW).
    ''' </summary>
    Private Shared Sub initConvertTable_SJ_P1_For_SJ700B(ByRef rConvertTable() As TableItem)
        rConvertTable = New TableItem() _
        { _
        New TableItem(-1, 0.0!, -1, 0.0!, -1, 0.0!), _
        New TableItem(2, 0.4!, -1, 0.0!, 2, 0.75!), _
        New TableItem(3, 0.5!, 2, 0.75!, 2, 0.75!), _
        New TableItem(4, 0.75!, 3, 1.5!, 3, 1.5!), _
        New TableItem(5, 1.1!, -1, 0.0!, 3, 1.5!), _
        New TableItem(6, 1.5!, 4, 2.2!, 4, 2.2!), _
        New TableItem(7, 2.2!, 5, 3.7!, 5, 3.7!), _
        New TableItem(8, 3.0!, -1, 0.0!, 5, 3.7!), _
        New TableItem(9, 3.7!, 6, 5.5!, 6, 5.5!), _
        New TableItem(10, 4.0!, -1, 0.0!, 6, 5.5!), _
        New TableItem(11, 5.5!, 7, 7.5!, 7, 7.5!), _
        New TableItem(12, 7.5!, 8, 11.0!, 8, 11.0!), _
        New TableItem(13, 11.0!, 9, 15.0!, 9, 15.0!), _
        New TableItem(14, 15.0!, 10, 18.5!, 10, 18.5!), _
        New TableItem(15, 18.5!, 11, 22.0!, 11, 22.0!), _
        New TableItem(16, 22.0!, 12, 30.0!, 12, 30.0!), _
        New TableItem(17, 30.0!, 13, 37.0!, 13, 37.0!), _
        New TableItem(18, 37.0!, 14, 45.0!, 14, 45.0!), _
        New TableItem(19, 45.0!, 15, 55.0!, 15, 55.0!), _
        New TableItem(20, 55.0!, 16, 75.0!, 16, 75.0!), _
        New TableItem(21, 75.0!, 17, 90.0!, 17, 90.0!), _
        New TableItem(22, 90.0!, 18, 110.0!, 18, 110.0!), _
        New TableItem(23, 110.0!, 19, 132.0!, 19, 132.0!), _
        New TableItem(24, 132.0!, 20, 160.0!, 20, 160.0!), _
        New TableItem(25, 150.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(26, 160.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(27, 180.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(28, 185.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(29, 200.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(30, 220.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(31, 250.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(32, 280.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(33, 300.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(34, 315.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(35, 340.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(36, 355.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(37, 400.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(38, 450.0!, -1, 0.0!, 20, 160.0!), _
        New TableItem(39, 500.0!, -1, 0.0!, 20, 160.0!)}
    End Sub

    ''' <summary>
    ''' These wrappers bind each builder to its own shared field. The ByRef parameter lets the
    ''' builder store the new array directly into that field.
    ''' </summary>
    Private Shared Sub initConvertTable_SJ_P1_For_SJ700D_3()
        initConvertTable_SJ_P1_For_SJ700D_3(mConvertTable_SJ_P1_For_SJ700D_3)
    End Sub

    Private Shared Sub initConvertTable_SJ_P1_For_L700()
        initConvertTable_SJ_P1_For_L700(mConvertTable_SJ_P1_For_L700)
    End Sub

    Private Shared Sub initConvertTable_SJ_P1_For_SJ700B()
        initConvertTable_SJ_P1_For_SJ700B(mConvertTable_SJ_P1_For_SJ700B)
    End Sub

    ''' <summary>
    ''' Runs once, before the class is first used, so all three tables exist before any lookup. Each
    ''' call writes only its own field, so the order of the three calls does not matter.
    ''' </summary>
    Shared Sub New()
        initConvertTable_SJ_P1_For_SJ700D_3()
        initConvertTable_SJ_P1_For_L700()
        initConvertTable_SJ_P1_For_SJ700B()
    End Sub

    ''' <summary>
    ''' Searches the table linearly for the row whose destination code equals dstCapacityCode and
    ''' returns that row's apply code. The output is written only on a match, so on a False result
    ''' the caller's variable keeps its old value. Negative codes are rejected before the search,
    ''' which makes the -1 placeholder rows unreachable. Example: in the third table, code 10
    ''' matches the row (10, 4.0, -1, 0.0, 6, 5.5), so 6 is written and True is returned.
    ''' </summary>
    Private Shared Function getApplyCapacityCode(ByRef rConvertTable() As TableItem, ByVal dstCapacityCode As Integer, ByRef rApplyCapacityCode As Integer) As Boolean
        Dim bRet As Boolean = False
        If (rConvertTable Is Nothing) Then Return False
        If (0 > dstCapacityCode) Then Return False

        Dim i As Integer
        Dim wItem As TableItem
        ' Destination codes are unique within each table, so stopping at the first match loses
        ' nothing. A code with no row leaves bRet False.
        For i = 0 To rConvertTable.Length - 1
            wItem = rConvertTable(i)
            If (wItem.DstCapacityCode = dstCapacityCode) Then
                rApplyCapacityCode = wItem.ApplyCapacityCode
                bRet = True
                Exit For
            End If
        Next

        Return bRet
    End Function

	''' <summary>
	''' Public entry point. The outer Select matches the destination name and the inner Select
	''' matches the source name, and both are exact string cases. Two source names share the first
	''' table. The value written to rSrcCapacityCode is the row's apply code, not its paired source
	''' code. Example: source "L700" with destination code 5 returns True and writes 8.
	''' </summary>
	Public Shared Function getSourceDeviceCapacityCode(ByVal srcDeviceName As String, ByVal dstDeviceName As String, ByVal dstCapacityCode As Integer, ByRef rSrcCapacityCode As Integer) As Boolean
        Dim bRet As Boolean = True
        Select Case dstDeviceName
            Case "SJ-P1 (SH1) (Ver.2)"
                Select Case srcDeviceName
                    Case "SJ700D-3", "SJ700-2"
                        bRet = getApplyCapacityCode(mConvertTable_SJ_P1_For_SJ700D_3, dstCapacityCode, rSrcCapacityCode)
                    Case "L700"
                        bRet = getApplyCapacityCode(mConvertTable_SJ_P1_For_L700, dstCapacityCode, rSrcCapacityCode)
                    Case "SJ700B"
                        bRet = getApplyCapacityCode(mConvertTable_SJ_P1_For_SJ700B, dstCapacityCode, rSrcCapacityCode)
                    ' A source name with no table for this destination fails without searching,
                    ' and rSrcCapacityCode is left untouched.
                    Case Else
                        bRet = False
                End Select
            ' Any other destination name fails in the same way, whatever the source name.
            Case Else
                bRet = False
        End Select

        Return bRet
    End Function

End Class
End Namespace
