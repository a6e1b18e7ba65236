' Holds the designer-side half of the MakerDisplay form: the override that releases the form's
' components, and Friend WithEvents fields for the form's controls and components. Declaring each
' field WithEvents lets any method in the class attach to that object's events with a Handles
' clause. Because the fields are Friend, other code in the same assembly can also read and replace
' them.
Option Explicit On
Imports System
Imports System.Media
Imports MTV3D65
Imports System.IO.Ports
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.DirectSound
Imports Maker.My.Resources
Imports System.Runtime.InteropServices 'For classes that wrap unmanaged A PI functions, such as MCI.


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MakerDisplay
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is still disposed even if releasing the
        ' components container throws.
        Try
            ' disposing is False when the call comes from the finalizer, and other managed objects
            ' must not be touched then. The Nothing check keeps an unassigned container from
            ' causing a NullReferenceException.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs last on every path, so the base Form always releases its window handle and
            ' child controls, whatever the outcome of the block above.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every field below is WithEvents. If one is reassigned at run time, Handles-based handlers
    ''' move to the new object and detach from the old one.
    ''' </summary>
    Friend WithEvents Button38 As System.Windows.Forms.Button
    Friend WithEvents Button62 As System.Windows.Forms.Button
    Friend WithEvents Button61 As System.Windows.Forms.Button
    Friend WithEvents Button63 As System.Windows.Forms.Button
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers may update controls
    ''' directly. A Tick handler that runs longer than the interval delays the next ticks.
    ''' </summary>
    Friend WithEvents WalkAroundTimer As System.Windows.Forms.Timer
    Friend WithEvents Button64 As System.Windows.Forms.Button
    Friend WithEvents Export As System.Windows.Forms.ToolStripButton
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents Button66 As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button69 As System.Windows.Forms.Button
    Friend WithEvents Button68 As System.Windows.Forms.Button
    Friend WithEvents Button67 As System.Windows.Forms.Button
    Friend WithEvents Button65 As System.Windows.Forms.Button
    Friend WithEvents TextBox30 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox29 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A BindingSource sits between controls and a data source. Controls bound through it follow
    ''' its current position and its change notifications.
    ''' </summary>
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    ''' <summary>
    ''' With EnableRaisingEvents set, an EventLog raises EntryWritten when entries are written to
    ''' the log it monitors.
    ''' </summary>
    Friend WithEvents EventLog1 As System.Diagnostics.EventLog
    ''' <summary>
    ''' SerialPort raises DataReceived on a secondary thread, not the UI thread. Any handler for it
    ''' must marshal to the form, for example with Invoke, before touching controls.
    ''' </summary>
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents EventLog2 As System.Diagnostics.EventLog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonMoveYneg As System.Windows.Forms.Button
    Friend WithEvents ButtonMoveYpos As System.Windows.Forms.Button
    Friend WithEvents ButtonMoveXpos As System.Windows.Forms.Button
    Friend WithEvents ButtonMoveZneg As System.Windows.Forms.Button
    Friend WithEvents ButtonMoveZpos As System.Windows.Forms.Button
    Friend WithEvents ButtonMoveXneg As System.Windows.Forms.Button
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ButtonSetRotation As System.Windows.Forms.Button
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox28 As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents CheckBoxSkin As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' NumericUpDown keeps Value within Minimum and Maximum. Assigning a value outside that range
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' An HScrollBar can only reach Maximum minus LargeChange plus one by user interaction, so code
    ''' that reads Value should allow for that upper bound.
    ''' </summary>
    Friend WithEvents ScaleBar As System.Windows.Forms.HScrollBar
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button

End Class
