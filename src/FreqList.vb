''' <summary>
''' The "List Mode..." window. It shows the list held in the current synthesizer and the list
''' settings SynthClass can set. FreqListObj holds it while it is open; closing it clears
''' FreqListObj, so the menu makes a new one next time.
''' </summary>
Public Class FreqList

    ''' <summary>
    ''' The controls that are locked while a list sweep runs.
    ''' </summary>
    Public BaseListSweepControlCollection As New Collection
    ''' <summary>
    ''' The device's list counter (DIAG:LISTREV?) when the list was last loaded.
    ''' </summary>
    Public ListCounter As UInt32
    Dim InUpdate As Boolean = False

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        BaseListSweepControlCollection.Add(ComboBox_ListDir)
        BaseListSweepControlCollection.Add(ComboBox_ListGen)
        BaseListSweepControlCollection.Add(TextBox_ListCount)
    End Sub

    Public Sub OpenFreqList()
        ReconnFreqList()
        LoadGUIList(True)
        Show()
        BringToFront()
    End Sub

    ''' <summary>
    ''' Connects the window to CurrSynth again after an open.
    ''' </summary>
    Public Sub ReconnFreqList()
        Me.Enabled = True
        Me.Text = "List Mode - TALDAVEX-T" + CurrSynth.Model + "#" + CurrSynth.Serial
    End Sub

    ''' <summary>
    ''' Called when the synthesizer is closed: the window stays, empty and disabled.
    ''' </summary>
    Public Sub DisconnFreqList()
        Me.Enabled = False
        Me.Text = "List Mode - closed"
        DataGridView_List.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Reads the list and the list settings from the device. Without Force this happens only when
    ''' the device's list counter differs from ListCounter.
    ''' </summary>
    Public Sub LoadGUIList(ByVal Force As Boolean)
        Dim cnt As UInt32
        Dim freqs As String = "", pows As String = "", outps As String = "", dwells As String = ""
        Dim seq As String = "", dir As String = "", gen As String = ""
        Dim count As ULong

        If CurrSynth.SynthObj Is Nothing Or Not Me.Enabled Then Exit Sub
        If CurrSynth.SynthObj.GetCounter(cnt) <> 0 Then Exit Sub
        If Not Force And cnt = ListCounter Then Exit Sub
        ListCounter = cnt

        CurrSynth.SynthObj.GetFreqList(freqs)
        CurrSynth.SynthObj.GetPowList(pows)
        CurrSynth.SynthObj.GetOutpList(outps)
        CurrSynth.SynthObj.GetDwellList(dwells)
        CurrSynth.SynthObj.GetSeqList(seq)
        CurrSynth.SynthObj.GetListDirection(dir)
        CurrSynth.SynthObj.GetListGeneration(gen)
        CurrSynth.SynthObj.GetListCount(count)

        InUpdate = True
        ' Frequencies come in Hz and are shown in MHz, like the main window.
        Dim cols()() As String = {SplitList(freqs), SplitList(pows), SplitList(outps), SplitList(dwells)}
        Dim rows As Integer = 0
        For Each col As String() In cols
            rows = Math.Max(rows, col.Length)
        Next
        DataGridView_List.Rows.Clear()
        For i As Integer = 0 To rows - 1
            Dim cells(4) As String
            Dim hz As Double
            cells(0) = (i + 1).ToString
            For c As Integer = 0 To 3
                If i < cols(c).Length Then cells(c + 1) = cols(c)(i)
            Next
            If toDouble(cells(1), hz) Then cells(1) = Format(hz / CurrSynth.SynthObj.FrequencyDisplayScale, CurrSynth.SynthObj.FreqDisplayFormat)
            DataGridView_List.Rows.Add(cells)
        Next
        TextBox_Seq.Text = seq
        ComboBox_ListDir.Text = dir
        ComboBox_ListGen.Text = gen
        TextBox_ListCount.Text = count.ToString
        TextBox_ListCount.BackColor = Color.White
        InUpdate = False
    End Sub

    Private Function SplitList(ByVal list As String) As String()
        If list = "" Then Return New String() {}
        Return list.Split(","c)
    End Function

    Private Sub ComboBox_ListDir_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_ListDir.SelectedIndexChanged
        If CurrSynth.SynthObj Is Nothing Or InUpdate Then Exit Sub
        CurrSynth.SynthObj.SetListDirection(ComboBox_ListDir.Text)
    End Sub

    Private Sub ComboBox_ListGen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_ListGen.SelectedIndexChanged
        If CurrSynth.SynthObj Is Nothing Or InUpdate Then Exit Sub
        CurrSynth.SynthObj.SetListGeneration(ComboBox_ListGen.Text)
    End Sub

    ''' <summary>
    ''' Enter sends the count; text that is not a whole number shows the error colour.
    ''' </summary>
    Private Sub TextBox_ListCount_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox_ListCount.KeyUp
        Dim count As ULong
        If CurrSynth.SynthObj Is Nothing Or e.KeyCode <> Keys.Enter Then Exit Sub
        If ULong.TryParse(TextBox_ListCount.Text, count) Then
            CurrSynth.SynthObj.SetListCount(count)
            TextBox_ListCount.BackColor = Color.White
        Else
            TextBox_ListCount.BackColor = Color.Yellow
        End If
    End Sub

    Private Sub FreqList_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If FreqListObj Is Me Then FreqListObj = Nothing
    End Sub

End Class
