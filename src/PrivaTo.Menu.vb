' Context-menu handlers for the PrivaTo control: they switch the current SynthObj's output
' blanking and temperature compensation, and open the frequency list. Each of the four switch
' handlers does nothing when there is no SynthObj or InUpdate is set. Otherwise it sends the
' setting, re-reads the attributes through RefreshAllAttributes and closes ContextMenuStrip1.
Imports System.Reflection.BindingFlags

Partial Public Class PrivaTo
    Inherits System.Windows.Forms.UserControl

    Private Sub OffToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OffToolStripMenuItem.Click
        ' InUpdate is tested so that a click arriving while the control is refreshing itself sends
        ' nothing to SynthObj.
        If CurrSynth.SynthObj Is Nothing Or InUpdate Then Exit Sub
        CurrSynth.SynthObj.OutpBlanking(False)
        RefreshAllAttributes()
        Me.ContextMenuStrip1.Hide()
    End Sub

    Private Sub OnToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OnToolStripMenuItem.Click
        If CurrSynth.SynthObj Is Nothing Or InUpdate Then Exit Sub
        CurrSynth.SynthObj.OutpBlanking(True)
        RefreshAllAttributes()
        Me.ContextMenuStrip1.Hide()
    End Sub

    Private Sub TempCompensationToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles TempCompensationToolStripMenuItem.DropDownOpening
        If CurrSynth.SynthObj Is Nothing Or InUpdate Then Exit Sub
        Dim TempComp As Boolean
        ' The selection changes only when IsTempComp returns 0, and any other return leaves the
        ' menu as it was; item 1 stands for on and item 0 for off, so the drop-down order must
        ' match.
        If CurrSynth.SynthObj.IsTempComp(TempComp) = 0 Then
            If TempComp Then
                Me.TempCompensationToolStripMenuItem.DropDown.Items(1).Select()
            Else
                Me.TempCompensationToolStripMenuItem.DropDown.Items(0).Select()
            End If
        End If
    End Sub

    Private Sub OnToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnToolStripMenuItem1.Click
        If CurrSynth.SynthObj Is Nothing Or InUpdate Then Exit Sub
        CurrSynth.SynthObj.TempComp(True)
        RefreshAllAttributes()
        Me.ContextMenuStrip1.Hide()
    End Sub

    Private Sub OffToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffToolStripMenuItem1.Click
        If CurrSynth.SynthObj Is Nothing Or InUpdate Then Exit Sub
        CurrSynth.SynthObj.TempComp(False)
        RefreshAllAttributes()
        Me.ContextMenuStrip1.Hide()
    End Sub

    Private Sub FrequencyListToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrequencyListToolStripMenuItem.Click
        ' The FreqList is created on first use and kept, so later clicks reopen the same instance.
        If FreqListObj Is Nothing Then
            FreqListObj = New FreqList
        End If
        FreqListObj.OpenFreqList()
    End Sub

End Class
