' Provides a settings tab for graph display options: two check boxes and six colour swatches
' mirror the fields of mSetting.Graph. On load, the tab copies the stored values into the
' controls, or defaults from a new GraphSetting if the stored one is not marked valid. Each colour
' button edits only its swatch's BackColor. UpdateSetting later copies the check box states and
' swatch colours back into mSetting.Graph.
Namespace Trace.Forms
Partial Public Class GraphSettingTab
    Inherits BaseSettingTab

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Writes the control state into mSetting.Graph. isValid is cleared before the fields change
    ''' and set again only after every field is written. The code has no path that returns False.
    ''' </summary>
    Public Overrides Function UpdateSetting() As Boolean
        Dim rc As Boolean = False
        mSetting.Graph.isValid = False
        With mSetting.Graph

            .GraphTitleVisible = CheckBoxGraphTitle.Checked
            .MeasureVisible = CheckBoxMeasure.Checked
            ' Each PictureBox's BackColor is the only place the chosen colour is held between the
            ' dialog and this copy.
            .GraphBackColor = PictureBoxGraphBackColor.BackColor
            .HCur1Color = PictureBoxHCur1.BackColor
            .HCur2Color = PictureBoxHCur2.BackColor
            .VCur1Color = PictureBoxVCur1.BackColor
            .VCur2Color = PictureBoxVCur2.BackColor
            .TriggerPointColor = PictureBoxTriggerPoint.BackColor


        End With
        rc = True
        mSetting.Graph.isValid = rc
        Return rc
    End Function

    Private Sub GraphSettingTab_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skips loading in the designer, so the setting object is not read while the form is only
        ' being drawn for editing.
        If Me.DesignMode Then Return
        ' An invalid setting is replaced by a new GraphSetting, so the controls show its initial
        ' values instead of partial data.
        If Not mSetting.Graph.isValid Then
            mSetting.Graph = New Data.GraphSetting
        End If
        With mSetting.Graph
            CheckBoxGraphTitle.Checked = .GraphTitleVisible
            CheckBoxMeasure.Checked = .MeasureVisible
            PictureBoxGraphBackColor.BackColor = .GraphBackColor
            PictureBoxHCur1.BackColor = .HCur1Color
            PictureBoxHCur2.BackColor = .HCur2Color
            PictureBoxVCur1.BackColor = .VCur1Color
            PictureBoxVCur2.BackColor = .VCur2Color
            PictureBoxTriggerPoint.BackColor = .TriggerPointColor
        End With
    End Sub

    ''' <summary>
    ''' The dialog opens on the swatch's current colour. Only OK writes the picked colour back, so
    ''' Cancel leaves the swatch unchanged. Using disposes the dialog after each click.
    ''' </summary>
    Private Sub ButtonGraphBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGraphBackColor.Click
        Using d As New ColorDialog
            d.Color = PictureBoxGraphBackColor.BackColor
            If d.ShowDialog = Windows.Forms.DialogResult.OK Then
                PictureBoxGraphBackColor.BackColor = d.Color
            End If
        End Using
    End Sub

    Private Sub ButtonHCur1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHCur1.Click
        Using d As New ColorDialog
            d.Color = PictureBoxHCur1.BackColor
            If d.ShowDialog = Windows.Forms.DialogResult.OK Then
                PictureBoxHCur1.BackColor = d.Color
            End If
        End Using
    End Sub

    Private Sub ButtonHCur2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonHCur2.Click
        Using d As New ColorDialog
            d.Color = PictureBoxHCur2.BackColor
            If d.ShowDialog = Windows.Forms.DialogResult.OK Then
                PictureBoxHCur2.BackColor = d.Color
            End If
        End Using
    End Sub

    Private Sub ButtonVCur1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonVCur1.Click
        Using d As New ColorDialog
            d.Color = PictureBoxVCur1.BackColor
            If d.ShowDialog = Windows.Forms.DialogResult.OK Then
                PictureBoxVCur1.BackColor = d.Color
            End If
        End Using
    End Sub

    Private Sub ButtonVCur2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonVCur2.Click
        Using d As New ColorDialog
            d.Color = PictureBoxVCur2.BackColor
            If d.ShowDialog = Windows.Forms.DialogResult.OK Then
                PictureBoxVCur2.BackColor = d.Color
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same pattern as the other colour buttons. The trigger point colour reaches mSetting.Graph
    ''' only when UpdateSetting runs.
    ''' </summary>
    Private Sub ButtonTriggerPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTriggerPoint.Click
        Using d As New ColorDialog
            d.Color = PictureBoxTriggerPoint.BackColor
            If d.ShowDialog = Windows.Forms.DialogResult.OK Then
                PictureBoxTriggerPoint.BackColor = d.Color
            End If
        End Using
    End Sub
End Class
End Namespace
