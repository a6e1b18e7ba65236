' These event handlers switch the editor between modes, each run by its own timer. Entering a tab
' calls stopothertimers to halt every mode timer and then starts that tab's timer. Each tick reads
' input, runs the mode's logic and then draws. Picking a part hands control from Timer1 to
' PartPlaceTimer and locks the list until placement ends. The mouse handlers keep the shared
' onscreen flag set while the pointer is over Display.
Option Strict On

Imports MTV3D65
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Media
Imports System.Threading
Imports System.Drawing.Imaging
Imports System.Math

Partial Public Class MakerDisplay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only an OK answer tears everything down. Any other answer sets e.Cancel, so the form stays
    ''' open.
    ''' </summary>
    Private Sub MakerDisplay_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim confirm As MsgBoxResult

        confirm = MsgBox("All unsaved stuff will be toast, you sure?", MsgBoxStyle.OkCancel, "Hey, Listen")
        If confirm = MsgBoxResult.Ok Then
            destroyallstuff()
        Else
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Setting -1 raises SelectedIndexChanged again. That handler skips adding a part but still
    ''' calls updatetriangles.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Display.Click
        PartsList.SelectedIndex = -1
    End Sub

    Private Sub PartsList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartsList.SelectedIndexChanged
        If PartsList.SelectedIndex <> -1 Then
            BigM.addpart(CStr(PartsList.SelectedItem))
            Timer1.Stop()
            PartPlaceTimer.Start()
            PartsList.Enabled = False
            PartsList.SelectedIndex = -1
        End If
        updatetriangles()
    End Sub


    Private Sub Display_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Display.MouseDown
        onscreen = True

    End Sub

    Private Sub Display_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Display.MouseEnter
        onscreen = True
        ' Focus moves keyboard input to the display whenever the pointer enters it.
        Display.Focus()
    End Sub

    Private Sub Display_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Display.MouseHover
        onscreen = True

    End Sub

    Private Sub Display_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Display.MouseLeave
        onscreen = False
    End Sub

    ''' <summary>
    ''' Each mode timer follows the same order: input first, then the mode's own logic, then Base or
    ''' the mode's renderer.
    ''' </summary>
    Private Sub PartPlaceTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartPlaceTimer.Tick
        AllInput()
        newmonsterpartinput()
        Base()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        MonsterLoop()
        Base()
    End Sub

    Private Sub OtherPartPlaceTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OtherPartPlaceTimer.Tick
        AllInput()
        monsterpartslide()
        Base()
    End Sub

    Public Sub stopothertimers()

        ' endParticles runs only when a particle timer was actually running, and it runs before
        ' those timers are stopped.
        If ParticleTimer.Enabled = True Or ParticleSlideTimer.Enabled = True Then
            endParticles()
        End If

        Timer1.Stop()
        MaterialTimer.Stop()
        OtherPartPlaceTimer.Stop()
        PartPlaceTimer.Stop()
        ParticleTimer.Stop()
        ParticleSlideTimer.Stop()
    End Sub

    Private Sub Parts_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Parts.Enter
        If Timer1.Enabled = False Then
            ' Timer1 isn't started before startedup is set, and it isn't restarted if Parts mode
            ' is already running.
            If startedup = True Then
                stopothertimers()
                Timer1.Start()
            End If
        End If
    End Sub

    Private Sub Materials_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Materials.Enter
        If MaterialTimer.Enabled = False Then
            ' Engine is cleared under the Objects lock before the mode switch.
            SyncLock Objects
                Engine.Clear()
            End SyncLock
            stopothertimers()
            selectobject(0)
            MaterialTimer.Start()
        End If
    End Sub

    Private Sub Particles_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParticlesTab.Enter
        If ParticleTimer.Enabled = False Then
            SyncLock Objects
                Engine.Clear()
            End SyncLock
            stopothertimers()
            selectobject(0)
            ParticleTimer.Start()
            startParticles()

        End If
    End Sub

    Private Sub MaterialTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaterialTimer.Tick
        AllInput()
        MatInput()
        MoveTheCamera()
        RenderMaterials()
    End Sub

End Class
