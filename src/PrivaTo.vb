' Partial Windows Forms user control holding the designer-side plumbing: disposal, control
' declarations, two colour fields, the constructor and a group of state variables. The constructor
' calls InitializeComponent, and the declared controls are reachable only after that call. Dispose
' releases the component container before handing off to the base control.
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PrivaTo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base control is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False (finalizer path), managed components are left alone; the
            ' Nothing check covers a container that was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Base disposal always runs and receives the same disposing flag.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls' events, and Friend exposes them to
    ''' the rest of the assembly.
    ''' </summary>
    Friend WithEvents ComboBox_TrigSlope As System.Windows.Forms.ComboBox
    Friend WithEvents T2100_Compatible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip_SCPI As System.Windows.Forms.ToolTip
    Friend WithEvents SetDwellStepToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTextBox_DwellStep As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents PowOutLabel As System.Windows.Forms.Label
    Friend WithEvents OutputBlankingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TempCompensationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OffToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrequencyListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region "Properties"

    ''' <summary>
    ''' Both colours are set by field initializers, so they hold Yellow and White before the
    ''' constructor body runs.
    ''' </summary>
    Private m_ErrorBackColor As Color = Color.Yellow
    Private m_NormalBackColor As Color = Color.White

#End Region ' Properties

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Variables"
    ''' <summary>
    ''' Every Boolean here starts False, and BaseSweepControlCollection starts as Nothing until
    ''' something assigns it.
    ''' </summary>
    Dim InUpdate As Boolean = False
    Dim BaseSweepControlCollection As Collection
    Dim FreqStartInUpdate As Boolean = False
    Dim FreqStopInUpdate As Boolean = False
    Dim PowerStartInUpdate As Boolean = False
    Dim PowerStopInUpdate As Boolean = False
    Dim ComboxSweepInUpdate As Boolean = False
    Dim ComboxDirectionInUpdate As Boolean = False
    Dim ComboxTrigSourceInUpdate As Boolean = False
    Dim ComboxTrigSlopeInUpdate As Boolean = False
    Dim RemapNeeded As Boolean = False
    Dim BadCalData As Boolean = False


#End Region 'Variables


End Class
