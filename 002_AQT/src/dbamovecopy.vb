''' <summary>
''' Dialog where the user picks a destination folder in the tree and chooses whether to move or copy
''' a file. The caller sets filename before showing it and reads newfolder and ismove once it
''' returns OK. The radio buttons keep the captions in step, and OK refuses when no folder is
''' selected or the name already exists there.
''' </summary>
Public Class dbamovecopy
    Public newfolder As String
    Public ismove As Boolean      ''if move

    Dim fname As String

    Public filename As String


    Private Sub dbamovecopy_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Cleared on load so a cancelled dialog leaves newfolder empty.
        newfolder = ""
        fname = file_fname(filename)
        SetCaption()
        ShowQueryTree(tv, opt.AllowChangeSharedQueries.value)
    End Sub

    Private Sub SetCaption()
        Try
            Dim a As String = IIf(rbmove.Checked, "Move ", "Copy ") & " file "
            Label1.Text = a + Chr(34) + fname + Chr(34) + " to...."
            Me.Text = a
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btncan_Click(sender As Object, e As EventArgs) Handles btncan.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub rbmove_CheckedChanged(sender As Object, e As EventArgs) Handles rbmove.CheckedChanged
        SetCaption()
    End Sub

    Private Sub rbcopy_CheckedChanged(sender As Object, e As EventArgs) Handles rbcopy.CheckedChanged
        SetCaption()
    End Sub

    Private Sub comok_Click(sender As Object, e As EventArgs) Handles comok.Click
        Try

            If tv.SelectedNode Is Nothing Then
                MsgBox("Select a folder")
                Exit Sub
            End If

            ' The selected node's Name holds the folder path.
            Dim f2 As String = tv.SelectedNode.Name
            If fileexists(f2 & "\" & fname, True) Then
                MsgBox("File " + Chr(34) + fname + Chr(34) + " already exists at " + f2)
                Exit Sub
            End If

            ' Results are set only after both checks pass.
            Me.DialogResult = DialogResult.OK
            newfolder = f2
            ismove = rbmove.Checked
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub
End Class
