' Form1's jobs, clicked as a user clicks them. Run under an X display, with stubs/ first on PATH
' and MONO_IOMAP=all (see README).
Public Class Form1Tests
    ''' <summary>
    ''' Form1 extracts its tools into this folder; AnyExtracted looks here unless a test points
    ''' Form1 at another folder.
    ''' </summary>
    Shared ReadOnly temp As String = FileIO.SpecialDirectories.Temp
    ''' <summary>
    ''' These are the files Form1 can extract; several tests assert that none of them is left in the
    ''' temp folder.
    ''' </summary>
    Shared ReadOnly extracted() As String = {"avrdude.conf", "avrdude.exe", "libusb0.dll", "micronucleus.exe", "t45_default.hex", "t85_default.hex"}
    ''' <summary>
    ''' The ports are read once, when the class loads, and every test compares ComboBox1's items
    ''' with this array.
    ''' </summary>
    Shared ReadOnly ports() As String = New Devices.Computer().Ports.SerialPortNames.ToArray()

    Shared Function AnyExtracted() As Boolean
        Return extracted.Any(Function(name) File.Exists(Path.Combine(temp, name)))
    End Function

    ' Shows a new Form1 under the culture, as the language buttons do; folder, if given, stands for
    ' the user's temp folder.
    Shared Function Open(culture As String, Optional folder As String = Nothing) As NewFlashBootloader.Form1
        ' Both cultures are set before Form1 is constructed, so the form loads its texts and
        ' message strings in that language.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
        Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(culture)
        Dim form As New NewFlashBootloader.Form1
        ' The private field is found by name, so if Form1 renames "path", GetField returns Nothing
        ' and SetValue throws.
        If folder IsNot Nothing Then GetType(NewFlashBootloader.Form1).GetField("path", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, folder)
        form.Show()
        Return form
    End Function

    ' Runs the action, answering each message box that it shows (Mono's MessageBoxForm); returns
    ' the boxes' texts.
    Shared Function Answering(answer As DialogResult, action As Action) As List(Of String)
        Dim texts As New List(Of String)
        ' Tick is raised through the message loop, which a modal message box keeps running, so the
        ' handler can answer a box while action is still blocked inside it.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                ' Only boxes still at DialogResult.None are taken, so a box already answered but
                ' not yet closed is not counted twice; ToList takes a snapshot before any result
                ' is set.
                For Each box In Application.OpenForms.OfType(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.DialogResult = DialogResult.None).ToList()
                    ' msgbox_text is a private field of Mono's MessageBoxForm, which holds the
                    ' text the box shows.
                    texts.Add(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                    ' Setting DialogResult on a modal form closes it, and the call that showed it
                    ' returns this answer.
                    box.DialogResult = answer
                Next
            End Sub
        timer.Start()
        action()
        ' Disposing stops the timer, so boxes shown after the action are left unanswered.
        timer.Dispose()
        Return texts
    End Function

    ' Starts the program as its start does and takes one step, on its newest Form1, at each tick
    ' of the message loop; returns when its last form has closed.
    Shared Sub RunProgram(ParamArray steps() As Action(Of NewFlashBootloader.Form1))
        Dim taken = 0
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                taken += 1
                ' Step number taken runs on the tick with that count. Last picks the newest Form1,
                ' so after a language button the next step acts on the replacement form.
                steps(taken - 1)(Application.OpenForms.OfType(Of NewFlashBootloader.Form1).Last())
            End Sub
        timer.Start()
        ' Run blocks until the program's last form closes, with no command-line arguments.
        Call New NewFlashBootloader.My.MyApplication().Run(New String() {})
        timer.Dispose()
        ' Equality shows that each step ran, which means the program stayed open until its final
        ' step closed it.
        Assert.Equal(steps.Length, taken)
    End Sub

    <Fact>
    Sub StartListsThePortsAndDeletesLeftovers()
        ' The temp folder is seeded with every extractable name, so the start must delete them for
        ' AnyExtracted to be false.
        For Each name In extracted
            File.WriteAllText(Path.Combine(temp, name), "left over")
        Next
        Dim listed() As Object = Nothing, selected = ""
        RunProgram(Sub(form)
                       listed = form.ComboBox1.Items.Cast(Of Object).ToArray()
                       selected = form.ComboBox1.Text
                       form.Close()
                   End Sub)
        Assert.Equal(ports, listed)
        ' With no ports, the expected selection is the empty string.
        Assert.Equal(If(ports.FirstOrDefault(), ""), selected)
        Assert.False(AnyExtracted())
    End Sub

    <Fact>
    Sub RefreshReadsThePortsAgain()
        Dim form = Open("en-US")
        ' The fake entry must be gone after Refresh, which shows the list is rebuilt rather than
        ' appended to.
        form.ComboBox1.Items.Add("COM99")
        form.Btn_Refresh.PerformClick()
        Assert.Equal(ports, form.ComboBox1.Items.Cast(Of Object).ToArray())
        form.Close()
    End Sub

    <Fact>
    Sub LanguageButtonsReplaceTheFormAndTheProgramGoesOn()
        Dim texts As New List(Of String)
        ' The first step switches to Portuguese, the second reads the label and switches back, and
        ' the third reads the label and closes, all within one program run.
        RunProgram(Sub(form) form.Btn_lang_br.PerformClick(),
                   Sub(form)
                       texts.Add(form.Button1.Text)
                       form.Btn_lang_us.PerformClick()
                   End Sub,
                   Sub(form)
                       texts.Add(form.Button1.Text)
                       form.Close()
                   End Sub)
        Assert.Equal({"Gravar bootloader", "Flash bootloader"}, texts)
    End Sub

    <Theory>
    <InlineData("en-US", "You should select the serial port and the correct Attiny to be flashed", "You should select the serial port where the Attiny is connected")>
    <InlineData("pt-BR", "Você deve selecionar a porta e o Attiny que será gravado", "Você deve selecionar a porta onde o Attiny está conectado")>
    Sub PromptsWithoutPortOrChipStartNothing(culture As String, flashPrompt As String, micronucleusPrompt As String)
        Dim form = Open(culture)
        Dim shown = Answering(DialogResult.OK,
            Sub()
                ' Three clicks each miss one input: flashing without a port, flashing without a
                ' chip, and Micronucleus without a port; each must show one prompt and extract
                ' nothing.
                form.ComboBox1.Text = ""
                form.ComboBox2.Text = "Attiny 45"
                form.Button1.PerformClick()
                form.ComboBox1.Text = "COM3"
                form.ComboBox2.Text = ""
                form.Button1.PerformClick()
                form.ComboBox1.Text = ""
                form.Button2.PerformClick()
            End Sub)
        Assert.Equal({flashPrompt, flashPrompt, micronucleusPrompt}, shown)
        Assert.False(AnyExtracted())
        form.Close()
    End Sub

    <Theory>
    <InlineData("en-US", "Action canceled")>
    <InlineData("pt-BR", "Ação cancelada")>
    <InlineData("de-DE", "Action canceled")>
    Sub FuseConfirmationNoUnchecksYesKeeps(culture As String, canceled As String)
        Dim form = Open(culture)
        ' Checking the box asks for confirmation; answering No shows a second box with the cancel
        ' text and unchecks the box. With de-DE the English text is expected.
        Dim shown = Answering(DialogResult.No, Sub() form.CheckBox1.Checked = True)
        Assert.Equal(canceled, shown.Last())
        Assert.Equal(2, shown.Count)
        Assert.False(form.CheckBox1.Checked)
        ' Answering Yes shows only the confirmation.
        Assert.Single(Answering(DialogResult.Yes, Sub() form.CheckBox1.Checked = True))
        Assert.True(form.CheckBox1.Checked)
        form.Close()
    End Sub

    ' Reads what the device stand-in reports when avrdude leaves programming mode.
    Shared Function Report(device As Process) As List(Of String)
        Dim lines As New List(Of String)
        Do
            Dim line = device.StandardError.ReadLineAsync()
            Assert.True(line.Wait(60000), "the device reported nothing")
            lines.Add(line.Result)
        Loop Until lines.Last().StartsWith("lfuse")
        Return lines
    End Function

    <Theory>
    <InlineData("Attiny 45", "attiny45", "t45_default", False, False)>
    <InlineData("Attiny 45", "attiny45", "t45_default", False, True)>
    <InlineData("Attiny 45", "attiny45", "t45_default", True, False)>
    <InlineData("Attiny 45", "attiny45", "t45_default", True, True)>
    <InlineData("Attiny 85", "attiny85", "t85_default", False, False)>
    <InlineData("Attiny 85", "attiny85", "t85_default", False, True)>
    <InlineData("Attiny 85", "attiny85", "t85_default", True, False)>
    <InlineData("Attiny 85", "attiny85", "t85_default", True, True)>
    Sub FlashWritesTheBootloaderAndFusesIntoTheChip(chip As String, device As String, hex As String, fuses As Boolean, console As Boolean)
        Dim image As Byte() = NewFlashBootloader.My.Resources.ResourceManager.GetObject(hex)
        Dim expected = Text.Encoding.ASCII.GetString(image).Split(vbLf).
            Where(Function(record) record.StartsWith(":10")).Select(Function(record) $"flash {record.Substring(3, 4)} {record.Substring(9, 32)}").ToList()
        expected.Add(If(fuses, "lfuse e1 hfuse 5d efuse fe", "lfuse 62 hfuse df efuse ff"))
        Dim socat = Process.Start(New ProcessStartInfo("socat", $"pty,link=COM3,raw,echo=0 ""EXEC:mono {Path.Combine(AppContext.BaseDirectory, "Device.exe")} {device}""") With {.UseShellExecute = False, .RedirectStandardError = True})
        ' A temp folder whose name has a space, as with a profile name of two words.
        Dim folder = Directory.CreateDirectory(Path.Combine(temp, "New Flash")).FullName
        Try
            Dim form = Open("en-US", folder)
            form.ComboBox1.Text = "COM3"
            form.ComboBox2.Text = chip
            form.CheckBox2.Checked = console
            Answering(DialogResult.Yes, Sub() form.CheckBox1.Checked = fuses)
            ' A second flash against the same running device must give the same report, and must
            ' rewrite the hex file in the folder.
            For flash = 1 To 2
                form.Button1.PerformClick()
                Assert.Equal(expected, Report(socat))
                Assert.Equal(image, File.ReadAllBytes(Path.Combine(folder, hex & ".hex")))
            Next
            form.Close()
        Finally
            ' kill runs in Finally, so a failed assertion still ends socat and frees COM3 for
            ' other tests.
            Process.Start("kill", socat.Id).WaitForExit()
            socat.WaitForExit()
        End Try
    End Sub

    <Fact>
    Sub MicronucleusIsExtractedAndTheMessageShows()
        Dim form = Open("en-US")
        form.ComboBox1.Text = "COM3"
        Dim shown = Answering(DialogResult.OK, Sub() form.Button2.PerformClick())
        Assert.Equal({"Check the minimized prompt screen. You should connect you board with the flashed Attiny"}, shown)
        ' No folder is given here, so the executable must land in the real temp folder, byte for
        ' byte equal to the resource.
        Assert.Equal(NewFlashBootloader.My.Resources.micronucleus, File.ReadAllBytes(Path.Combine(temp, "micronucleus.exe")))
        form.Close()
    End Sub
End Class
