Imports System.Reflection
Imports Dramevio

''' <summary>
''' Runs the program's forms under the test: pumps their messages and answers the message boxes
''' they raise, keeping each box's caption and text, the input boxes, with the next of Answers
''' (Cancel when there is none), and the script windows (frmScript), keeping their text in Scripts.
''' </summary>
Friend Module Ui
    Friend ReadOnly Messages As New List(Of String)
    Friend ReadOnly Answers As New Queue(Of String)
    Friend ReadOnly Scripts As New List(Of String)
    Friend mWatcher As Timer

    ''' <summary>
    ''' Begins a test where the program begins, with the state the splash's LoadAMX leaves (the key
    ''' phrase of the stored passwords), and watches its dialogs.
    ''' </summary>
    Friend Sub WatchDialogs()
        Common.LoadAMX()
        Messages.Clear()
        Answers.Clear()
        Scripts.Clear()
        If mWatcher Is Nothing Then
            mWatcher = New Timer With {.Interval = 100}
            AddHandler mWatcher.Tick, AddressOf CloseMessageBoxes
            mWatcher.Start()
        End If
    End Sub

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In New ArrayList(Application.OpenForms)
            If f.GetType().Name.Contains("MessageBox") Then
                Dim body As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(f.Text & ": " & If(body Is Nothing, "", CStr(body.GetValue(f))))
                f.Close()
            ElseIf TypeOf f Is frmScript AndAlso f.Visible Then
                Scripts.Add(CType(f, frmScript).txtScript.Text)
                f.Close()
            ElseIf f.Modal AndAlso f.GetType() Is GetType(Form) Then
                Dim box As TextBox = f.Controls.OfType(Of TextBox)().FirstOrDefault()
                If box IsNot Nothing Then
                    Messages.Add(f.Text & ": " & String.Join(" ", f.Controls.OfType(Of Label)().Select(Function(l) l.Text)))
                    If Answers.Count > 0 Then
                        box.Text = Answers.Dequeue()
                        f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                    Else
                        f.Close()
                    End If
                End If
            End If
        Next
    End Sub

    Friend Sub Pump(ByVal ms As Integer)
        PumpUntil(Function() False, ms)
    End Sub

    Friend Function PumpUntil(ByVal done As Func(Of Boolean), ByVal ms As Integer) As Boolean
        Dim stopAt As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            If done() Then Return True
            Threading.Thread.Sleep(20)
        Loop While Now < stopAt
        Return done()
    End Function

    ''' <summary>Runs a step as a user of the named culture does (the forms run on this thread).</summary>
    Friend Sub InCulture(ByVal name As String, ByVal stepToRun As Action)
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(name)
        Try
            stepToRun()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    Friend Function Said(ByVal part As String) As Boolean
        Return Messages.Exists(Function(m) m.Contains(part))
    End Function
End Module
