Imports System
Imports System.Math
Imports System.Management
Imports PrivaTo.TALDAVEXSynthCommon
Imports System.Timers

Partial Public Class PrivaTo
    Inherits System.Windows.Forms.UserControl

''' <summary>
''' Rebuilds SynthList from the serial ports Windows reports, keeping already created synth objects
''' for ports still present, then refills the combo box and picks CurrSynth. Returns True on every
''' path, including when no synthesizer is found.
''' </summary>
Private Function MapHardware()
        Dim PNPDeviceID As String
        Dim vArray() As String
        Dim ManagementClass As New ManagementClass("Win32_SerialPort")
        Dim ManagementObjectCollection As ManagementObjectCollection
        Dim ManagementObject As ManagementObject
        Dim mySynth As SYNTH
        Dim Synth2240 As SynthClass
        Dim Synth2220 As SynthClass
        Dim Synth2100 As SynthClass
        Dim Synth2270 As SynthClass
        Dim SynthA As Integer
        Dim COMArray(128) As SYNTH
        Dim SynthCnt As Integer
        Dim Name As String
        Dim COMListIndex As Integer
        Dim Found As Boolean
        Dim I As Integer

        ManagementObjectCollection = ManagementClass.GetInstances
        mySynth = Nothing
        Name = ""

        'convert synthlist to comlist before resetting
        'if have junk synth in currsynth, then this will remove it from the list.. this is ok, need list to only hold active devices
        SynthCnt = 0
        ' Move the old list into COMArray and clear SynthList, so objects for ports that are still
        ' attached can be reused below. Entries for ports that are gone are dropped. COMArray
        ' holds 129 entries.
        For SynthA = 0 To NumSynthList - 1 Step 1
            COMArray(SynthCnt) = SynthList(SynthA)
            SynthCnt += 1
            SynthList(SynthA) = Nothing
        Next SynthA
        NumSynthList = 0

        'start fresh
        ComboBox_ReMap.Items.Clear()

        For Each ManagementObject In ManagementObjectCollection
            PNPDeviceID = ManagementObject("PNPDeviceID").ToString()
            vArray = PNPDeviceID.Split("\"c)

            'expecting 3 strings
            ' array 1 = "USB"
            ' array 2 MUST contain "1EBA_XXXX..." where xxxx determines synth model
            ' array 3 = "1000..." serial number

            If (vArray.Length = 3) Then
                ' Only USB devices whose second PNPDeviceID part contains 1EBA are treated as
                ' synthesizers.
                If (vArray(0) = "USB") And (vArray(1).Contains("1EBA")) Then
                    'okay, we have a 1EBA. should be one of our synths..
                    'next char after 1EBA will 1EBA will be '_"... then we will nee to skip 1EBA_ to get to xxxx to get model
                    Name = ""
                    If (vArray(1).Length >= 17) Then
                        ' The four model characters start at index 13, so the length check above
                        ' is needed to avoid a Substring exception.
                        Name = vArray(1).Substring(13, 4)
                    End If
                    If (Name = "2240") Or (Name = "2220") Or (Name = "2100") Or (Name = "2270") Then
                        ' COMID is the DeviceID string and is the key used to match a port against
                        ' the previous scan.
                        mySynth.COMID = ManagementObject("DeviceID").ToString()
                        mySynth.Model = Name
                        mySynth.Serial = vArray(2)

                        'note.. objct is created when currsynth is mapped to user selected.. for now, if object = nothing, that is default case
                        'we should be able to keep current object if the COM ID has it.. otherwise, it would be deleted by the remap hardware button foir free
                        If ((CurrSynth.COMID = mySynth.COMID) And (CurrSynth.Serial = mySynth.Serial) And (CurrSynth.Model = mySynth.Model)) Then
                            mySynth.SynthObj = CurrSynth.SynthObj
                            mySynth.Type = CurrSynth.Type
                        Else
                            'it not the currently scanned one, so see if the one we are adding is already in existance
                            Found = False
                            ' Other ports are matched on COMID alone. A reused entry keeps its
                            ' SynthObj, which may still be Nothing if it was never created.
                            For COMListIndex = 0 To SynthCnt - 1 Step 1
                                If (COMArray(COMListIndex).COMID = mySynth.COMID) Then
                                    'yup.. use the previous synthobj if valid (Null if not created yet)
                                    mySynth.SynthObj = COMArray(COMListIndex).SynthObj
                                    mySynth.Type = COMArray(COMListIndex).Type
                                    Found = True
                                    Exit For
                                End If
                            Next COMListIndex

                            'didnt find it this itme, soo it must be new.
                            If (Found = False) Then
                                'create it here.. dont open it here... just create it
                                If (mySynth.Model = "2240") Then
                                    ' A new port only gets a SynthClass created and initialised
                                    ' here. Opening it happens later, when the user selects it.
                                    mySynth.Type = SynthType.TALDAVEX_SynthT2240

                                    Synth2240 = New SynthClass
                                    Synth2240.Init(SynthType.TALDAVEX_SynthT2240)
                                    mySynth.SynthObj = Synth2240
                                ElseIf (mySynth.Model = "2220") Then
                                    mySynth.Type = SynthType.TALDAVEX_SynthT2220

                                    Synth2220 = New SynthClass
                                    Synth2220.Init(SynthType.TALDAVEX_SynthT2220)
                                    mySynth.SynthObj = Synth2220
                                ElseIf (mySynth.Model = "2100") Then
                                    mySynth.Type = SynthType.TALDAVEX_SynthT2100

                                    Synth2100 = New SynthClass
                                    Synth2100.Init(SynthType.TALDAVEX_SynthT2100)
                                    mySynth.SynthObj = Synth2100
                                ElseIf (mySynth.Model = "2270") Then
                                    mySynth.Type = SynthType.TALDAVEX_SynthT2270

                                    Synth2270 = New SynthClass
                                    Synth2270.Init(SynthType.TALDAVEX_SynthT2270)
                                    mySynth.SynthObj = Synth2270
                                End If
                            End If
                        End If

                        mySynth.State = True
                        SynthList(NumSynthList) = mySynth
                        NumSynthList += 1

                        System.Console.WriteLine("PNPDeviceID=" & PNPDeviceID)
                    End If
                End If
            End If
        Next

        If (NumSynthList > 0) Then
            For I = 0 To (NumSynthList - 1) Step 1
                ' Combo box items are added in SynthList order, so an item index is also the
                ' SynthList index.
                ComboBox_ReMap.Items.Add("TALDAVEX-T" + SynthList(I).Model + "#" + SynthList(I).Serial)
            Next I

            ' An empty SynthObj with a non-empty COMID means the mapped synth was not found again.
            ' The selection is cleared and the controls are disabled rather than switching to
            ' another device.
            If (CurrSynth.SynthObj Is Nothing) Then
                'synth could have been removed.. check if coml id is empty, if it is, then nothing mapped for currsynth
                If (CurrSynth.COMID <> "") Then
                    ComboBox_ReMap.Text = ""
                    Call EnableAllControls(False)
                Else
                    'okay, map to first one in the list
                    CurrSynth = SynthList(0)

                    If (CurrSynth.SynthObj Is Nothing) Then
                        Button_ReMap.Text = "OPEN"
                    ElseIf CurrSynth.SynthObj.IsOpen = True Then
                        Button_ReMap.Text = "REFRESH"

                        Call ReadAllAttributes()
                        Call EnableAllControls(True)
                    Else
                        Button_ReMap.Text = "OPEN"
                    End If

                    'always switch the combo box text in this case.. because synth has be added/removed and curr synth has to be first in list
                    ComboBox_ReMap.Text = ComboBox_ReMap.Items(0)
                End If
            Else
                'this is when re-map hardward is done on some other Synth page and then back to the current one.. current synth sohudl still be already mapped
                ComboBox_ReMap.Text = "TALDAVEX-T" + CurrSynth.Model + "#" + CurrSynth.Serial
            End If
        Else
            'default no synht present
            CurrSynth.SynthObj = Nothing
            CurrSynth.COMID = ""
            CurrSynth.Serial = ""
            CurrSynth.Model = ""
            CurrSynth.Type = SynthType.TALDAVEX_Synth_INVALID

            ' With no synthesizer detected, CurrSynth is reset to empty fields and an invalid
            ' type, so later scans take the "nothing mapped" path.
            Button_ReMap.Text = "ReMap Hardware"
        End If

        MapHardware = True
    End Function

''' <summary>
''' Applies range, resolution and format limits from the current synth's model to every entry
''' control, then refreshes values. Returns False if no synth object exists or the refresh fails.
''' </summary>
Private Function ReadAllAttributes()

        If (CurrSynth.SynthObj Is Nothing) Then
            ReadAllAttributes = False
            Exit Function
        End If

        'setup frequency limits from synth model
        FrequencyUpDown.Maximum = CurrSynth.SynthObj.MaxFrequency
        FrequencyUpDown.Minimum = CurrSynth.SynthObj.MinFrequency
        ' FreqStepUpDown below copies Resolution, DisplayScale and DisplayFormat from here and
        ' takes the frequency span as its maximum, so these lines must stay ahead of it.
        FrequencyUpDown.Resolution = CurrSynth.SynthObj.FrequencyResolution
        FrequencyUpDown.DisplayScale = CurrSynth.SynthObj.FrequencyDisplayScale
        FrequencyUpDown.DisplayFormat = CurrSynth.SynthObj.FreqDisplayFormat
        FrequencyUpDown.TextField_1.BackColor = m_NormalBackColor

        'steo over the full range you allow overall for freq
        FreqStepUpDown.Maximum = FrequencyUpDown.Maximum - FrequencyUpDown.Minimum
        ' For example, Min 10 MHz and Max 4400 MHz allow steps from one resolution unit up to 4390
        ' MHz.
        FreqStepUpDown.Minimum = FrequencyUpDown.Resolution
        FreqStepUpDown.Resolution = FrequencyUpDown.Resolution
        FreqStepUpDown.DisplayScale = FrequencyUpDown.DisplayScale
        FreqStepUpDown.DisplayFormat = FrequencyUpDown.DisplayFormat
        FreqStepUpDown.Increment = FreqStepUpDown.Resolution
        FreqStepUpDown.TextField_1.BackColor = m_NormalBackColor

        'PowerRes = .1 on all
        PowerUpDown.Maximum = CurrSynth.SynthObj.MaxPowerdBm
        PowerUpDown.Minimum = CurrSynth.SynthObj.MinPowerdBm
        PowerUpDown.Resolution = CurrSynth.SynthObj.PowerResolution
        PowerUpDown.DisplayFormat = CurrSynth.SynthObj.PowerDisplayFormat
        PowerUpDown.DisplayScale = CurrSynth.SynthObj.PowerDisplayScale
        PowerUpDown.TextField_1.BackColor = m_NormalBackColor

        'Step minium of PowerRes which is .1
        PowerStepUpDown.Maximum = CurrSynth.SynthObj.MaxPowerResolutiondBm
        ' Power step can't go below the fixed 0.1 power resolution set above.
        PowerStepUpDown.Minimum = CurrSynth.SynthObj.PowerResolution
        PowerStepUpDown.Resolution = CurrSynth.SynthObj.PowerResolution
        PowerStepUpDown.DisplayFormat = CurrSynth.SynthObj.PowerDisplayFormat
        PowerStepUpDown.DisplayScale = CurrSynth.SynthObj.PowerDisplayScale
        PowerStepUpDown.Increment = CurrSynth.SynthObj.PowerResolution
        PowerStepUpDown.TextField_1.BackColor = m_NormalBackColor

        'swweep limits.. no need to read obj for this, always the same
        SweepUpDown.Maximum = UInteger.MaxValue
        SweepUpDown.Minimum = 1
        SweepUpDown.Resolution = 1
        SweepUpDown.DisplayFormat = "###0"
        SweepUpDown.DisplayScale = 1
        SweepUpDown.TextField_1.BackColor = m_NormalBackColor

        DwellTimeUpDown.Maximum = CurrSynth.SynthObj.MaxDwellTime
        DwellTimeUpDown.Minimum = CurrSynth.SynthObj.MinDwellTime
        ' One microsecond resolution matches the six decimal places of the display format.
        DwellTimeUpDown.Resolution = CurrSynth.SynthObj.DwellResolution
        DwellTimeUpDown.DisplayFormat = CurrSynth.SynthObj.DwellDisplayFormat
        DwellTimeUpDown.DisplayScale = CurrSynth.SynthObj.DwellDisplayScale
        DwellTimeUpDown.Increment = CurrSynth.SynthObj.DwellResolution
        DwellTimeUpDown.TextField_1.BackColor = m_NormalBackColor

        'and this stuf ned by UserEntry..
        TextBox_FreqStart.BackColor = m_NormalBackColor
        TextBox_FreqStop.BackColor = m_NormalBackColor
        TextBox_PowerStart.BackColor = m_NormalBackColor
        TextBox_PowerStop.BackColor = m_NormalBackColor

        'list not suppoted until sw greater than 2.4
        If (Not CurrSynth.SynthObj Is Nothing) And ((CurrSynth.Model = "2270") Or (CurrSynth.Model = "2240") Or (CurrSynth.Model = "2220")) And (CurrSynth.SynthObj.SwRev > 2.4) Then
            'supported
            If Not (ComboBox_Sweep.Items.Contains("Frequency List")) Then
                ' Only the 2270, 2240 and 2220 with SwRev strictly above 2.4 reach here; 2.4
                ' itself is excluded. Each add is guarded so repeated reads do not duplicate
                ' entries.
                ComboBox_Sweep.Items.Add("Frequency List")
            End If

            If Not (ComboBox_Sweep.Items.Contains("Power List")) Then
                ComboBox_Sweep.Items.Add("Power List")
            End If

            If Not (ComboBox_Sweep.Items.Contains("Frequency+Power List")) Then
                ComboBox_Sweep.Items.Add("Frequency+Power List")
            End If
        Else
            'not supported.. so remove from combubox
            If (ComboBox_Sweep.Items.Contains("Frequency List")) Then
                ' The list modes are removed so that switching to a 2100 or to older firmware does
                ' not leave list modes offered from a previous synth.
                ComboBox_Sweep.Items.Remove("Frequency List")
            End If
            If (ComboBox_Sweep.Items.Contains("Power List")) Then
                ComboBox_Sweep.Items.Remove("Power List")
            End If
            If (ComboBox_Sweep.Items.Contains("Frequency+Power List")) Then
                ComboBox_Sweep.Items.Remove("Frequency+Power List")
            End If
        End If

        ' If the refresh fails, the result is False even though all limits above have already been
        ' applied.
        If Not (RefreshAllAttributes()) Then
            ReadAllAttributes = False
            Exit Function
        End If

        ReadAllAttributes = True
    End Function
End Class
