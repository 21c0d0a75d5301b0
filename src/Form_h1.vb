''' <summary>
''' Button1 joins eighteen control values (the numeric boxes as text, with the three combo texts and
''' TextBox5 between them) using ";" and passes the result, with Label31's text, to SET_ESSxHIDRO.
''' Button2 first empties the shared lists and resets gornja_granica to 0, so a repeated click
''' starts from an empty state. It then walks each root of TreeView1 depth-first through dodaj_nod.
''' For every node, dodaj_nod appends its text, full path, level and root text at the same index of
''' four parallel lists, and raises gornja_granica to the deepest level seen. Form2 is opened only
''' after this is done.
''' </summary>
Public Class Form_h1

    ''' <summary>
    ''' Stores the shown fields, in the order puni_formu1 reads them, as field 25 of the pipe in Label31.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim polja() As String = {NumericUpDown3.Value.ToString, NumericUpDown4.Value.ToString, NumericUpDown5.Value.ToString,
            ComboBox1.Text, NumericUpDown6.Value.ToString, NumericUpDown12.Value.ToString, NumericUpDown7.Value.ToString,
            ComboBox2.Text, NumericUpDown8.Value.ToString, NumericUpDown13.Value.ToString, NumericUpDown9.Value.ToString,
            ComboBox3.Text, NumericUpDown10.Value.ToString, NumericUpDown14.Value.ToString, NumericUpDown11.Value.ToString,
            TextBox5.Text, NumericUpDown15.Value.ToString, NumericUpDown16.Value.ToString}

        SET_ESSxHIDRO(Label31.Text, String.Join(";", polja))

    End Sub

    ''' <summary>
    ''' Flattens the channel tree into the lists Form2 walks, then opens Form2.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        nod_root1.Clear()
        NOD_ime.Clear()
        NOD_STRING.Clear()
        NOD_LEVEL.Clear()
        NOD_ROOT.Clear()
        gornja_granica = 0

        For Each korijen As TreeNode In TreeView1.Nodes
            nod_root1.Add(korijen.Text)
            dodaj_nod(korijen, korijen.Text)
        Next

        Dim frm_2 As New Form2
        frm_2.Show()

    End Sub

    Private Sub dodaj_nod(ByVal nod As TreeNode, ByVal korijen As String)

        NOD_ime.Add(nod.Text)
        NOD_STRING.Add(nod.FullPath)
        NOD_LEVEL.Add(nod.Level.ToString)
        NOD_ROOT.Add(korijen)
        If nod.Level > gornja_granica Then
            gornja_granica = nod.Level
        End If

        For Each dijete As TreeNode In nod.Nodes
            dodaj_nod(dijete, korijen)
        Next

    End Sub

End Class
