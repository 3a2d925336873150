Imports System.Reflection
Imports WallMake = WindowsAppJwwWallMake.Hairetsu

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal windows that a job opens, in the order they open, as a user would, and
''' keeps the title and text of each. A window with no answer left is cancelled and noted.
''' </summary>
Public Class Answers
    Private ReadOnly Steps As New Queue(Of Action(Of Form))
    Public ReadOnly Seen As New List(Of String)
    Private WithEvents Clock As New Timer With {.Interval = 50}
    ' The windows answered that are still open.
    Private ReadOnly Open As New HashSet(Of Form)

    Public Sub New(ParamArray answers() As Action(Of Form))
        For Each a In answers
            Steps.Enqueue(a)
        Next
        AddHandler Application.ThreadException, AddressOf Failed
        Clock.Start()
    End Sub

    Private Sub Failed(sender As Object, e As Threading.ThreadExceptionEventArgs)
        Seen.Add("(unanswered) " & e.Exception.ToString())
    End Sub

    Private Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
        Dim top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
        If top Is Nothing OrElse Open.Contains(top) Then Return
        Open.Add(top)
        AddHandler top.VisibleChanged, Sub(s, a) If Not top.Visible Then Open.Remove(top)
        Dim text As FieldInfo = top.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Seen.Add(top.Text & If(text Is Nothing, "", "|" & CStr(text.GetValue(top))))
        If Steps.Count = 0 Then
            Seen.Add("(unanswered)")
            Dim texts As List(Of String) = Find(Of Button)(top).Select(Function(b) b.Text).ToList()
            top.DialogResult = If(texts.Contains("OK"), DialogResult.OK, If(texts.Contains("No"), DialogResult.No, DialogResult.Cancel))
        Else
            Steps.Dequeue()(top)
        End If
    End Sub

    ''' <summary>Shows a program's main window and answers what opens from it.</summary>
    Public Shared Function Show(main As Form, ParamArray answers() As Action(Of Form)) As Answers
        Dim a As New Answers(answers)
        main.ShowDialog()
        a.Done()
        Return a
    End Function

    Public Sub [Stop]()
        Clock.Stop()
        RemoveHandler Application.ThreadException, AddressOf Failed
    End Sub

    Public Sub Done()
        [Stop]()
        Assert.DoesNotContain("(unanswered)", Seen)
        Assert.Empty(Steps)
    End Sub

    ''' <summary>Answers a message box.</summary>
    Public Shared Function Reply(result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = result
    End Function

    ''' <summary>Clicks a button of the window, found by its name or its text.</summary>
    Public Shared Function Press(button As String) As Action(Of Form)
        Return Act(Sub(f) Find(f, button).PerformClick())
    End Function

    ''' <summary>Does what a user does in the window, once it has opened.</summary>
    Public Shared Function Act(ParamArray steps() As Action(Of Form)) As Action(Of Form)
        Return Sub(f) f.BeginInvoke(Sub()
                                        Try
                                            For Each s In steps
                                                s(f)
                                            Next
                                        Catch e As Exception
                                            ' BeginInvoke would keep the failure to itself.
                                            Application.OnThreadException(e)
                                            f.DialogResult = DialogResult.Cancel
                                        End Try
                                    End Sub)
    End Function

    ''' <summary>Selects the list entry at index i, or types into the first text box.</summary>
    Public Shared Function Pick(i As Integer) As Action(Of Form)
        Return Sub(f) Find(Of ListBox)(f).First().SelectedIndex = i
    End Function

    Public Shared Function Enter(text As String) As Action(Of Form)
        Return Sub(f) Find(Of TextBox)(f).First().Text = text
    End Function

    Public Shared Function Click(button As String) As Action(Of Form)
        Return Sub(f) Find(f, button).PerformClick()
    End Function

    ''' <summary>Types into the window's first text box, then presses OK (an input box).</summary>
    Public Shared Function Type(text As String) As Action(Of Form)
        Return Act(Enter(text), Click("OK"))
    End Function

    ''' <summary>Chooses a file in an open-file dialog, or with button "Save" in a save-file dialog.</summary>
    Public Shared Function Choose(path As String, Optional button As String = "Open") As Action(Of Form)
        Return Act(Sub(f) Find(Of ComboBox)(f).First(Function(c) c.Visible AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path, Click(button))
    End Function

    Public Shared Function Find(f As Control, name As String) As Button
        Return Find(Of Button)(f).First(Function(b) b.Name = name OrElse b.Text = name)
    End Function

    Public Shared Function Find(Of T As Control)(f As Control) As IEnumerable(Of T)
        Return f.Controls.Cast(Of Control)().SelectMany(Function(c) Find(Of T)(c).Concat(If(TypeOf c Is T, {CType(c, T)}, {}))).ToList()
    End Function
End Class

''' <summary>
''' A working folder for one job: JWC_TEMP.TXT as Jw_cad leaves it, and empty wall, opening and
''' settings files, as a new install has them. The shared state starts as in a new process.
''' </summary>
Public Module Plans
    Public ReadOnly Header() As String = {"hq", "hk 0", "hs 100 100 100 100 100 100 100 100 100 100 100 100 100 100 100 100",
        "hcw 2 2.5 3 4 5 6 7 8 9 10", "hch 2 2.5 3 4 5 6 7 8 9 10", "hcd 0 0 0.5 0.5 0.5 0.5 1 1 1 1", "lg0", "ly0", "lc1", "lt1", "cn3", "#"}

    ''' <summary>8000 × 5000 split at x = 4000: two rooms of 20 ㎡.</summary>
    Public ReadOnly TwoRooms() As String = {" 0 0 8000 0", " 0 5000 8000 5000", " 0 0 0 5000", " 4000 0 4000 5000", " 8000 0 8000 5000"}

    ''' <summary>A 10000 × 8000 room with a 2000 × 2000 room inside it.</summary>
    Public ReadOnly Nested() As String = {" 0 0 10000 0", " 10000 0 10000 8000", " 10000 8000 0 8000", " 0 8000 0 0",
        " 2000 2000 4000 2000", " 4000 2000 4000 4000", " 4000 4000 2000 4000", " 2000 4000 2000 2000"}

    Public Folder As String

    Public Sub Prepare(ParamArray lines() As String)
        Folder = IO.Path.Combine(IO.Path.GetTempPath(), "jobs", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        WallMake.sFilePathD = Empty("ePlus.txt")
        WallMake.sFilePathD2 = Empty("WallSetting.txt")
        WallMake.sFilePathD3 = Empty("KaikoData.txt")
        WindowsAppJwwAxisSquare.Hairetsu.sFilePathD = Empty("AxisWall.txt")
        WindowsAppJwwAxisSquare.Hairetsu.sFilePathD2 = Empty("AxisSetting.txt")
        WindowsAppJwwAxisSquare.Hairetsu.sFilePathL = Empty("License_L.txt")
        WindowsAppJwwAxisSquare.Hairetsu.sFilePathF = Empty("License_F.txt")
        WindowsAppJwwAxisSquare.Hairetsu.sFilePathI = Empty("License_I.txt")
        Again(lines)
    End Sub

    ''' <summary>The next run in the same folder: a new JWC_TEMP.TXT and the state of a new process.</summary>
    Public Sub Again(ParamArray lines() As String)
        IO.File.WriteAllLines("JWC_TEMP.TXT", Header.Concat(lines))
        For Each f In GetType(WallMake).GetFields(BindingFlags.Public Or BindingFlags.Static)
            If f.FieldType.IsArray Or f.FieldType.IsValueType Then f.SetValue(Nothing, If(f.FieldType.IsValueType, Activator.CreateInstance(f.FieldType), Nothing))
        Next
    End Sub

    Private Function Empty(name As String) As String
        IO.File.WriteAllText(name, "")
        Return IO.Path.Combine(Folder, name)
    End Function

    ''' <summary>JWC_TEMP.TXT after the job, from the line after the header's last kept line.</summary>
    Public Function Written() As String()
        Return IO.File.ReadAllLines(IO.Path.Combine(Folder, "JWC_TEMP.TXT")).Skip(Header.Length - 2).ToArray()
    End Function
End Module
