''' <summary>
''' Runs the main window as an MDI container that hosts every other screen as a child form. On load
''' it shows a login form inside itself. Every menu handler but the About one follows the same
''' steps: ask each open child to close, then create a new instance of one form, attach it to this
''' window and show it maximized. One report handler first checks the shared db.pcu_code value and
''' does nothing but show an error unless it equals "admin". Because each click builds a fresh form,
''' nothing typed into an earlier screen survives a switch between menu items.
''' </summary>
Public Class frmMain
    Private Sub ลงทะเบยนToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ลงทะเบยนToolStripMenuItem.Click
        Dim frm As Form
        ' MdiChildren returns an array of the current children, so closing forms inside this loop
        ' does not disturb the enumeration. A child whose FormClosing handler cancels the close
        ' would stay open beside the new one.
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New Form1
        ' MdiParent must be set before Show so the form opens inside this window's client area
        ' rather than as a separate top-level window.
        frmdata.MdiParent = Me
        ' Maximized makes the child fill the parent's client area, so only one screen is visible
        ' even if an earlier child refused to close.
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()

    End Sub

    Private Sub สงLabToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles สงLabToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New frmSendLab
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The caption is the only text set on load; every other title comes from the child forms.
        Me.Text = "Lab Smart Online (LSO) วันที่ปรับปรุง : 20-10-2020 เพิ่มดูผล Lab PCC"

        ' Nothing is closed first because at load time no children exist yet.
        Dim frmdata As New frmLogin
        frmdata.MdiParent = Me

        ' Show, not ShowDialog, so this handler returns at once and the menus stay clickable while
        ' the login child is open; no menu handler here checks whether login has finished.
        frmdata.Show()
    End Sub

    Private Sub รายงานผลสงสงตรวจToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles รายงานผลสงสงตรวจToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New frmExportData
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()

    End Sub

    Private Sub รายงานผลANCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles รายงานผลANCToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New frmexportanc
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()
    End Sub

    Private Sub รายงานผลNCDToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles รายงานผลNCDToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New frmexportncd
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()
    End Sub

    Private Sub ผพฒนาToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ผพฒนาToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        ' Unlike the other screens, the About box is not maximized and keeps its designed size
        ' inside the parent.
        Dim frmdata As New AboutBox1

        frmdata.MdiParent = Me

        frmdata.Show()
    End Sub

    Private Sub รายงานการสงตรวจToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles รายงานการสงตรวจToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New frmListSend
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()

    End Sub

    Private Sub สงLabANCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles สงLabANCToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New frmSendLabAnc
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()
    End Sub

    Private Sub สงLabStoolToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles สงLabStoolToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New frmSendLabStool
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()

    End Sub

    Private Sub รายงานผลStoolToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles รายงานผลStoolToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New frmexportstool
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()
    End Sub

    Private Sub รายงานการสงตรวจแยกTestToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles รายงานการสงตรวจแยกTestToolStripMenuItem.Click
        ' db.pcu_code is read when the item is clicked, so the check uses whatever value the
        ' shared db holds at that moment; an exact match on the string "admin" is the only value
        ' that reaches the Else branch.
        If Not db.pcu_code = "admin" Then
            MsgBox("เมนูนี้เฉพาะผู้ดูและระบบเท่านั้น", vbCritical, "ผิดพลาด")
            ' The open screens stay as they were.
        Else

            ' Closing happens only after the check passes, inside the Else branch.
            Dim frm As Form
            For Each frm In Me.MdiChildren
                frm.Close()
            Next

            Dim frmdata As New frmListTest
            frmdata.MdiParent = Me
            frmdata.WindowState = FormWindowState.Maximized
            frmdata.Show()
        End If

    End Sub

    Private Sub รายงานผลRHTypingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles รายงานผลRHTypingToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        ' Same close-then-open sequence as the other report handlers; only the form type differs.
        Dim frmdata As New frmExportRh
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()
    End Sub

    Private Sub สงLabPAPSMEARToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles สงLabPAPSMEARToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New frmpap
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()
    End Sub

    Private Sub สงLabPCCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles สงLabPCCToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        ' A new frmpcc is built on every click, so any earlier one has already been asked to close
        ' by the loop above.
        Dim frmdata As New frmpcc
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()
    End Sub

    Private Sub รายงานผลPCCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles รายงานผลPCCToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        Dim frmdata As New frmexportpcc
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()
    End Sub

    Private Sub รายงานผลCBCToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles รายงานผลCBCToolStripMenuItem.Click
        Dim frm As Form
        For Each frm In Me.MdiChildren
            frm.Close()
        Next

        ' Adding another menu screen means copying one of these handlers and changing only the
        ' form type; keep MdiParent before Show and the close loop before creating the form.
        Dim frmdata As New frmexportcbc
        frmdata.MdiParent = Me
        frmdata.WindowState = FormWindowState.Maximized
        frmdata.Show()
    End Sub
End Class
