''' <summary>
''' Numeric up/down control built from a text field and two stacked buttons, holding a Double that
''' can be stepped or typed. Buttons, their hold-repeat timers and the Up/Down keys step by
''' Increment through IncVal/DecVal, which clamp to Minimum..Maximum. Typed text goes through
''' TextFieldHandleChange, which rounds to Resolution and range-checks it. UpdateVal stores the
''' value, colours the field, rewrites the text and raises Change. Any text change clears
''' RefreshTextField, so callers set it just before UpdateVal, and IsBeingModified makes the Value
''' setter ignore outside writes while the user edits.
''' </summary>
Public Class TALDAVEXUpDown
    '*************************** Storage for constant property values ***
    Private Const m_def_Value = 0
    Private Const m_def_Increment = 1
    Private Const m_def_Resolution = 1
    Private Const m_def_Minimum = -60
    Private Const m_def_Maximum = 40000
    Private Const m_def_DisplayFormat = "####0.000000"
    Private Const m_def_DisplayScale = 1
    Private Const m_DesignBorderWidth = 5
    '*************************** Storage for primary property values ***
    Private m_Value As Double
    Private m_Increment As Double = m_def_Increment
    Private m_Resolution As Double = m_def_Resolution
    Private m_Minimum As Double = m_def_Minimum
    Private m_Maximum As Double = m_def_Maximum
    Private m_DisplayFormat As String = m_def_DisplayFormat
    Private m_DisplayScale As Double = m_def_DisplayScale
    Private m_ErrorBackColor As Color = m_def_ErrorBackColor
    Private m_NormalBackColor As Color
    Private Shared m_def_ErrorBackColor As Color = Color.Yellow
    Private m_def_NormalBackColor As Color = Color.White
    Private InUpdate As Boolean
    ''' <summary>
    ''' True only while UpdateVal writes the text, so TextFieldHandleChange can tell it was reached
    ''' from there and does not re-enter UpdateVal.
    ''' </summary>
    Private InUpdateVal As Boolean
    Private m_BorderWidth As Integer
    ''' <summary>
    ''' Gates UpdateVal's text write and Change event; every TextChanged clears it.
    ''' </summary>
    Private RefreshTextField As Boolean
    ''' <summary>
    ''' Set while the user types, or on focus during a sweep; while set, the Value setter is ignored
    ''' and Leave commits the text.
    ''' </summary>
    Public IsBeingModified As Boolean

    Event Change()

    ''' <summary>
    ''' Resets every property to its default, including limits and format, whereas Load keeps what
    ''' the host set.
    ''' </summary>
    Private Sub UserControl_InitProperties()
        InUpdate = True                  'Avoid infinite loop from changing
        InUpdateVal = False
        IsBeingModified = False
        m_DisplayFormat = m_def_DisplayFormat
        m_DisplayScale = m_def_DisplayScale
        m_ErrorBackColor = m_def_ErrorBackColor
        m_NormalBackColor = m_def_NormalBackColor
        m_BorderWidth = m_DesignBorderWidth
        m_Minimum = m_def_Minimum
        m_Maximum = m_def_Maximum
        m_Resolution = m_def_Resolution
        m_Increment = m_def_Increment
        RefreshTextField = True          'Do not refresh if only the text field changes
        UpdateVal(m_def_Value)
        InUpdate = False
    End Sub

    Private Sub UserControl_Initialize()
        TALDAVEXUpDown_Resize()          'Otherwise text field height=0
    End Sub
    'Update everything based on new value
    Private Sub UpdateVal(ByVal NewVal As Double)
        ' Half a Resolution of slack on each side absorbs rounding: with Maximum 40000 and
        ' Resolution 1, 40000.4 stays normal and 40000.6 shows the error colour. An out-of-range
        ' value is still stored.
        If NewVal > m_Maximum + m_Resolution / 2 Then
            TextField_1.BackColor = m_ErrorBackColor
        ElseIf NewVal < m_Minimum - m_Resolution / 2 Then
            TextField_1.BackColor = m_ErrorBackColor
        Else 'Less confusing this way
            TextField_1.BackColor = m_NormalBackColor
        End If
        m_Value = NewVal
        InUpdateVal = True
        ' Writing Text fires TextChanged, which clears RefreshTextField, but this branch is
        ' already entered, so Change is still raised.
        If RefreshTextField Then
            TextField_1.Text = Format(NewVal / m_DisplayScale, m_DisplayFormat)
            If Not InUpdate And TextField_1.BackColor = m_NormalBackColor Then
                RaiseEvent Change()
            End If
        End If
        InUpdateVal = False
    End Sub

    Private Sub IncVal()
        ' Example: Value 39999.5, Increment 1 and Maximum 40000 give 40000.5, clamped to 40000, so
        ' holding the button stops at the limit rather than going out of range.
        Dim newval As Double = m_Value + m_Increment
        If newval > m_Maximum Then
            newval = m_Maximum
        ElseIf newval < m_Minimum Then
            newval = m_Minimum
        End If
        UpdateVal(newval)
    End Sub

    Private Sub DecVal()
        ' Mirror of IncVal: Value -59.5 with Increment 1 and Minimum -60 gives -60.5, clamped to
        ' -60.
        Dim newval As Double = m_Value - m_Increment
        If newval > m_Maximum Then
            newval = m_Maximum
        ElseIf newval < m_Minimum Then
            newval = m_Minimum
        End If
        UpdateVal(newval)
    End Sub
    'Handle manually typed data in the text field
    Private Sub TextFieldHandleChange()
        Try
            ' CDbl throws on non-numeric text; the Catch turns that into the error colour and
            ' leaves m_Value unchanged.
            Dim d As Double = CDbl(TextField_1.Text)
            Dim errrng, errneg As Boolean
            ' Rounds to the nearest multiple of Resolution. Example: DisplayScale 1, Resolution
            ' 0.5 and text 2.3 give ftmp = (2.3 + 0.25) / 0.5 = 5.1, Int gives 5 and val = 2.5.
            ' For -2.3, ftmp is -4.1, Int floors it to -5 and val = -2.5. The 1E-10 nudge moves
            ' ftmp away from zero before Int.
            Dim ftmp As Double = (d * m_DisplayScale + m_Resolution / 2) / m_Resolution
            Dim itmp As Long
            If ftmp >= 0 Then
                itmp = CLng(Int(ftmp + 1.0E-10))        'Truncate
            Else
                itmp = CLng(Int(ftmp - 1.0E-10))        'Truncate
            End If
            Dim val As Double = itmp * m_Resolution
            ' errneg uses <=, so a value exactly half a Resolution below Minimum is rejected,
            ' while one exactly half above Maximum passes.
            errrng = (val > m_Maximum + m_Resolution / 2)
            errneg = (val <= m_Minimum - m_Resolution / 2)
            If errrng Or errneg Then    'Allow roundoff
                ' Thrown only to reach the Catch, which applies the error colour and leaves the
                ' stored value as it was.
                Throw New System.ArgumentOutOfRangeException(" val=" & CStr(val))
            End If
            If Not InUpdateVal Then     'We didn't get called from a resolution increment
                UpdateVal(val)
            Else
                TextField_1.BackColor = m_NormalBackColor
            End If
        Catch ex As Exception
            TextField_1.BackColor = m_ErrorBackColor       'On out-of-range or conversion exception
        End Try
    End Sub
    ''' <summary>
    ''' While IsBeingModified is set, a write is dropped so it cannot overwrite text the user is
    ''' still editing; otherwise it is stored, displayed and may raise Change.
    ''' </summary>
    Public Property Value() As Double
        Get
            Value = m_Value
        End Get
        Set(ByVal NewVal As Double)
            If IsBeingModified Then
                Exit Property
            End If
            RefreshTextField = True
            UpdateVal(NewVal)
            If TextField_1.BackColor = m_NormalBackColor Then
            End If
        End Set
    End Property
    ''' <summary>
    ''' This setter, like the limit and format setters after it, only stores the value; the field is
    ''' not redrawn or re-checked until the next UpdateVal.
    ''' </summary>
    Public Property Increment() As Double
        Get
            Increment = m_Increment
        End Get
        Set(ByVal NewIncrement As Double)
            m_Increment = NewIncrement
        End Set
    End Property
    Public Property Resolution() As Double
        Get
            Resolution = m_Resolution
        End Get
        Set(ByVal NewRes As Double)
            m_Resolution = NewRes
        End Set
    End Property
    Public Property Minimum() As Double
        Get
            Minimum = m_Minimum
        End Get
        Set(ByVal NewMin As Double)
            m_Minimum = NewMin
        End Set
    End Property
    Public Property Maximum() As Double
        Get
            Maximum = m_Maximum
        End Get
        Set(ByVal NewMax As Double)
            m_Maximum = NewMax
        End Set
    End Property
    Public Property DisplayFormat() As String
        Get
            DisplayFormat = m_DisplayFormat
        End Get
        Set(ByVal NewFormat As String)
            m_DisplayFormat = NewFormat
        End Set
    End Property
    Public Property DisplayScale() As Double
        Get
            DisplayScale = m_DisplayScale
        End Get
        Set(ByVal NewScale As Double)
            m_DisplayScale = NewScale
        End Set
    End Property
    Public Property ErrorBackColor() As Color
        Get
            ErrorBackColor = m_ErrorBackColor
        End Get
        Set(ByVal NewErrorBackColor As Color)
            m_ErrorBackColor = NewErrorBackColor
        End Set
    End Property

    ''' <summary>
    ''' Runs after construction; Minimum, Maximum, Resolution, Increment, DisplayFormat,
    ''' DisplayScale and ErrorBackColor start at their defaults when declared, so what the host set
    ''' before Load stays.
    ''' </summary>
    Private Sub TALDAVEXUpDown_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TALDAVEXUpDown_Resize()
        InUpdate = True                  'Avoid infinite loop from changing
        InUpdateVal = False
        IsBeingModified = False
        m_NormalBackColor = m_def_NormalBackColor
        m_BorderWidth = m_DesignBorderWidth
        TextField_1.Text = "1.0"
        ' This must follow the Text assignment, whose TextChanged cleared RefreshTextField;
        ' UpdateVal(0) then replaces "1.0" with the formatted zero, and InUpdate keeps Change from
        ' firing.
        RefreshTextField = True          'Do not refresh if only the text field changes
        UpdateVal(m_def_Value)
        InUpdate = False
    End Sub

    Private Sub TALDAVEXUpDown_Resize()
        Dim buttonsize As Integer
        ' Example: Height 50 and Width 60 give 25, capped to 60 / 3 = 20; the square buttons stack
        ' on the right edge and the text field takes the remaining width.
        buttonsize = CInt((Me.Height / 2)) 'Must be under 1/2 height or visible bug
        If buttonsize > Me.Width / 3 Then
            buttonsize = CInt(Me.Width / 3) 'Ok, if  we squeeze from the left
        End If
        UpButton.Height = buttonsize
        UpButton.Width = buttonsize
        UpButton.Left = Me.Width - buttonsize
        UpButton.Top = 0

        DownButton.Height = buttonsize
        DownButton.Width = buttonsize
        DownButton.Left = Me.Width - buttonsize
        DownButton.Top = buttonsize

        TextField_1.Left = 0
        TextField_1.Width = Me.Width - buttonsize - 1
        ' Top is centred using the field's height from before the next statement sets it from the
        ' font size and border width.
        TextField_1.Top = CInt((Me.Height - TextField_1.Height) / 2)
        TextField_1.Height = CInt(Me.Font.Size * 34.375 + 2 * m_BorderWidth)
    End Sub
    'These routines handle events from the user
    Public Property Enable() As Boolean
        Get
            Enable = Me.Enabled
        End Get
        Set(ByVal NewState As Boolean)
            Me.Enabled = NewState
            UpButton.Enabled = NewState
            DownButton.Enabled = NewState
            TextField_1.Enabled = NewState
        End Set
    End Property

    ''' <summary>
    ''' Click fires on release, so a short press gives one step here, and a held press adds this
    ''' step after the timer's repeats.
    ''' </summary>
    Private Sub UpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpButton.Click
        RefreshTextField = True
        IncVal()
    End Sub

    Private Sub DownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownButton.Click
        RefreshTextField = True
        DecVal()
    End Sub

    Private Sub TextField_1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextField_1.TextChanged
        RefreshTextField = False
    End Sub

    Private Sub TextField_1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextField_1.Leave
        ' Commits only when the user typed into the field; leaving after button or arrow steps
        ' changes nothing.
        If Not IsBeingModified Then Exit Sub
        IsBeingModified = False
        RefreshTextField = True
        TextFieldHandleChange()
    End Sub

    Private Sub TextField_1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextField_1.KeyUp
        If CurrSynth.SynthObj Is Nothing Then Exit Sub
        RefreshTextField = True
        ' Up and Down first commit any pending typed text, then step from the resulting m_Value.
        If Keys.Up = e.KeyCode Then
            If IsBeingModified Then
                TextFieldHandleChange()
            End If
            IsBeingModified = False
            RefreshTextField = True
            IncVal()
        ElseIf Keys.Down = e.KeyCode Then
            If IsBeingModified Then
                TextFieldHandleChange()
            End If
            IsBeingModified = False
            RefreshTextField = True
            DecVal()
        ElseIf Keys.Enter = e.KeyCode Then
            ' While SynthObj is sweeping, Enter leaves IsBeingModified set, so outside Value
            ' writes stay blocked after the commit.
            If Not CurrSynth.SynthObj.Sweeping Then IsBeingModified = False
            TextFieldHandleChange()
        Else
            ' Any other key counts as editing; the text is parsed only later, on Enter, Leave or
            ' an arrow key.
            IsBeingModified = True
        End If
    End Sub

    Private Sub UpButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UpButton.MouseDown
        'This handles an arrow mouse button change event
        UpButtonTimer.Enabled = True
    End Sub

    Private Sub UpButton_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UpButton.MouseUp
        'This handles an arrow mouse button change event
        UpButtonTimer.Enabled = False
        ' Restores a 500 ms first-repeat delay for the next press; the tick handler drops the
        ' interval to 100 ms once repeating starts.
        UpButtonTimer.Interval = 500
    End Sub

    Private Sub UpButtonTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpButtonTimer.Tick
        'This handles an arrow mouse button tick event
        UpButtonTimer.Interval = 100
        RefreshTextField = True
        IncVal()
    End Sub

    Private Sub DownButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DownButton.MouseDown
        'This handles an arrow mouse button change event
        DownButtonTimer.Enabled = True
    End Sub

    Private Sub DownButton_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DownButton.MouseUp
        'This handles an arrow mouse button change event
        DownButtonTimer.Enabled = False
        ' Same reset as for the up button, so later presses wait 500 ms before auto-repeat.
        DownButtonTimer.Interval = 500
    End Sub

    Private Sub DownButtonTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownButtonTimer.Tick
        'This handles an arrow mouse button tick event
        DownButtonTimer.Interval = 100
        RefreshTextField = True
        DecVal()
    End Sub

    Private Sub TextField_1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextField_1.Enter
        If CurrSynth.SynthObj Is Nothing Then Exit Sub
        ' During a sweep, focusing the field marks it as being edited, holding off Value writes
        ' until Leave or an arrow key clears the flag.
        If CurrSynth.SynthObj.Sweeping Then IsBeingModified = True
    End Sub
End Class
