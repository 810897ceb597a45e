' Flashes an ATtiny45 or ATtiny85 through avrdude and runs micronucleus, using helper programs
' embedded as resources. At load the form fills the port list, fades in and deletes helper copies
' left in the user's temp folder. A flash writes avrdude, its config, libusb0.dll and the chip's
' hex image into that folder, then starts avrdude in a minimized cmd.exe window. The language is
' read from the thread culture each time it is needed, and changing it replaces the form with a
' new instance so that Load runs again. The path field ties together extraction, the command lines
' and cleanup, so all three must use the same file names.
Imports System.Threading
Imports System.IO
Imports System.Globalization

Public Class Form1
    ''' <summary>
    ''' Read once when the form is built; each helper file and command argument is this folder with
    ''' "\name" appended.
    ''' </summary>
    Dim path As String = My.Computer.FileSystem.SpecialDirectories.Temp

    ''' <summary>
    ''' fade_in blocks the UI thread for about 600 ms before the leftover helpers are deleted.
    ''' Deleting them before any button can be pressed makes the first flash write fresh copies,
    ''' because SaveFromResources skips files that already exist.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GetSerialPortNames()
        fade_in()
        clean_files()
        Dim langid As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name

        If langid = "en-US" Then

        End If
        If langid = "pt-BR" Then
        End If

    End Sub

    Sub SaveFromResources(ByVal FilePath As String, ByVal File As Object)
        ' The resource arrives as Object and is narrowed to Byte(); a resource of any other type
        ' throws InvalidCastException here instead of writing a file.
        Dim temp() As Byte = File
        ' A file already extracted in this session is kept, as a running avrdude.exe cannot be
        ' written. clean_files at load removes copies left over from earlier runs.
        If Not My.Computer.FileSystem.FileExists(FilePath) Then My.Computer.FileSystem.WriteAllBytes(FilePath, temp, False)
    End Sub

    ''' <summary>
    ''' Keeps only letters, digits, backslash, dot and colon, so "COM3" passes unchanged while "COM3
    ''' &amp; x" becomes "COM3x". This matters because the result is pasted unquoted after -P in a
    ''' cmd.exe line. Nothing gives an empty string, which leaves -P with no value.
    ''' </summary>
    Function SafePortName(ByVal portName As String) As String
        Dim result As String = ""
        If portName Is Nothing Then Return result
        For Each ch As Char In portName
            If Char.IsLetterOrDigit(ch) OrElse ch = "\"c OrElse ch = "."c OrElse ch = ":"c Then result &= ch
        Next
        Return result
    End Function

    ''' <summary>
    ''' Each of the four blocks below is chosen by the exact chip text and CheckBox1, and at most
    ''' one runs. CheckBox2 decides between cmd /k, which keeps the console open to show avrdude's
    ''' output, and cmd /c, which closes it when avrdude exits.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim langid As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name

        ' The missing-selection warning exists only for en-US and pt-BR, so under any other
        ' culture an empty selection makes the click do nothing.
        If ComboBox1.Text = "" Or ComboBox2.Text = "" Then
            If langid = "en-US" Then
                MsgBox("You should select the serial port and the correct Attiny to be flashed")
            End If
            If langid = "pt-BR" Then
                MsgBox("Você deve selecionar a porta e o Attiny que será gravado")
            End If
        Else
            ' The port test repeats what the outer Else already guarantees. Chip text other than
            ' "Attiny 45" or "Attiny 85" matches no block, so nothing is extracted or run.
            If ComboBox1.Text <> "" And ComboBox2.Text = "Attiny 45" And CheckBox1.Checked = False Then


                SaveFromResources(path & "\avrdude.conf", My.Resources.avrdude)
                SaveFromResources(path & "\avrdude.exe", My.Resources.avrdude1)
                SaveFromResources(path & "\libusb0.dll", My.Resources.libusb0)
                SaveFromResources(path & "\t45_default.hex", My.Resources.t45_default)

                If CheckBox2.Checked = True Then
                    ' Shell returns without waiting, so the handler ends while avrdude is still
                    ' running. With path C:\Temp and port COM3 the line is: cmd.exe
                    ' /k""C:\Temp\avrdude" -C"C:\Temp\avrdude.conf" -v -pattiny45 -cstk500v1
                    ' -PCOM3 -b19200 -Uflash:w:"C:\Temp\t45_default.hex":i". cmd strips the outer
                    ' quote pair, leaving each path quoted.
                    Shell("cmd.exe /k""""" & path & "\avrdude"" -C""" & path & "\avrdude.conf"" -v -pattiny45 -cstk500v1 -P" & SafePortName(ComboBox1.Text) & " -b19200 -Uflash:w:""" & path & "\t45_default.hex"":i""", AppWinStyle.MinimizedFocus)

                Else
                    Shell("cmd.exe /c""""" & path & "\avrdude"" -C""" & path & "\avrdude.conf"" -v -pattiny45 -cstk500v1 -P" & SafePortName(ComboBox1.Text) & " -b19200 -Uflash:w:""" & path & "\t45_default.hex"":i""", AppWinStyle.MinimizedFocus)

                End If
            End If

            ' Reached only after the CheckBox1 handler accepted a Yes. The three extra -U
            ' operations use avrdude's immediate mode (":m") to write the low, high and extended
            ' fuse bytes in the same run as the flash write.
            If ComboBox1.Text <> "" And ComboBox2.Text = "Attiny 45" And CheckBox1.Checked = True Then


                SaveFromResources(path & "\avrdude.conf", My.Resources.avrdude)
                SaveFromResources(path & "\avrdude.exe", My.Resources.avrdude1)
                SaveFromResources(path & "\libusb0.dll", My.Resources.libusb0)
                SaveFromResources(path & "\t45_default.hex", My.Resources.t45_default)

                If CheckBox2.Checked = True Then
                    Shell("cmd.exe /k""""" & path & "\avrdude"" -C""" & path & "\avrdude.conf"" -v -pattiny45 -cstk500v1 -P" & SafePortName(ComboBox1.Text) & " -b19200 -Uflash:w:""" & path & "\t45_default.hex"":i -U lfuse:w:0xe1:m -U hfuse:w:0x5d:m -U efuse:w:0xfe:m""", AppWinStyle.MinimizedFocus)

                Else
                    Shell("cmd.exe /c""""" & path & "\avrdude"" -C""" & path & "\avrdude.conf"" -v -pattiny45 -cstk500v1 -P" & SafePortName(ComboBox1.Text) & " -b19200 -Uflash:w:""" & path & "\t45_default.hex"":i -U lfuse:w:0xe1:m -U hfuse:w:0x5d:m -U efuse:w:0xfe:m""", AppWinStyle.MinimizedFocus)

                End If
            End If

            ' Matches the Attiny 45 blocks except for the part flag -pattiny85 and the t85 hex
            ' image.
            If ComboBox1.Text <> "" And ComboBox2.Text = "Attiny 85" And CheckBox1.Checked = False Then


                SaveFromResources(path & "\avrdude.conf", My.Resources.avrdude)
                SaveFromResources(path & "\avrdude.exe", My.Resources.avrdude1)
                SaveFromResources(path & "\libusb0.dll", My.Resources.libusb0)
                SaveFromResources(path & "\t85_default.hex", My.Resources.t85_default)

                If CheckBox2.Checked = True Then
                    Shell("cmd.exe /k""""" & path & "\avrdude"" -C""" & path & "\avrdude.conf"" -v -pattiny85 -cstk500v1 -P" & SafePortName(ComboBox1.Text) & " -b19200 -Uflash:w:""" & path & "\t85_default.hex"":i""", AppWinStyle.MinimizedFocus)

                Else
                    Shell("cmd.exe /c""""" & path & "\avrdude"" -C""" & path & "\avrdude.conf"" -v -pattiny85 -cstk500v1 -P" & SafePortName(ComboBox1.Text) & " -b19200 -Uflash:w:""" & path & "\t85_default.hex"":i""", AppWinStyle.MinimizedFocus)

                End If
            End If

            If ComboBox1.Text <> "" And ComboBox2.Text = "Attiny 85" And CheckBox1.Checked = True Then


                SaveFromResources(path & "\avrdude.conf", My.Resources.avrdude)
                SaveFromResources(path & "\avrdude.exe", My.Resources.avrdude1)
                SaveFromResources(path & "\libusb0.dll", My.Resources.libusb0)
                SaveFromResources(path & "\t85_default.hex", My.Resources.t85_default)

                If CheckBox2.Checked = True Then
                    Shell("cmd.exe /k""""" & path & "\avrdude"" -C""" & path & "\avrdude.conf"" -v -pattiny85 -cstk500v1 -P" & SafePortName(ComboBox1.Text) & " -b19200 -Uflash:w:""" & path & "\t85_default.hex"":i -U lfuse:w:0xe1:m -U hfuse:w:0x5d:m -U efuse:w:0xfe:m""", AppWinStyle.MinimizedFocus)

                Else
                    Shell("cmd.exe /c""""" & path & "\avrdude"" -C""" & path & "\avrdude.conf"" -v -pattiny85 -cstk500v1 -P" & SafePortName(ComboBox1.Text) & " -b19200 -Uflash:w:""" & path & "\t85_default.hex"":i -U lfuse:w:0xe1:m -U hfuse:w:0x5d:m -U efuse:w:0xfe:m""", AppWinStyle.MinimizedFocus)

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch, so ports that have disappeared drop out on refresh.
    ''' Selecting index 0 gives ComboBox1 a non-empty Text whenever at least one port exists, which
    ''' satisfies the checks in both buttons.
    ''' </summary>
    Sub GetSerialPortNames()

        ComboBox1.Items.Clear()
        For Each sp As String In My.Computer.Ports.SerialPortNames
            ComboBox1.Items.Add(sp)
        Next
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub Btn_Refresh_Click(sender As Object, e As EventArgs) Handles Btn_Refresh.Click
        GetSerialPortNames()
    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub

    ''' <summary>
    ''' Setting both cultures on the UI thread before creating the new form lets its Load and every
    ''' later langid check see "en-US".
    ''' </summary>
    Private Sub Btn_lang_us_Click(sender As Object, e As EventArgs) Handles Btn_lang_us.Click
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
        Dim f As New Form1
        f.Show()
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Same replacement of the form as the English button, with the culture set to "pt-BR".
    ''' </summary>
    Private Sub Btn_lang_br_Click(sender As Object, e As EventArgs) Handles Btn_lang_br.Click
        Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("pt-BR")
        Dim f As New Form1
        f.Show()
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The repeated 0.1 steps pile up rounding error, so d reaches about 1.0999999999999999, which
    ''' still passes the test. That gives 12 passes of 50 ms each, and the last pass asks for an
    ''' opacity above 1.
    ''' </summary>
    Sub fade_in()
        Dim d As Double
        d = 0
        Do
            Me.Opacity = d
            Me.Refresh()
            System.Threading.Thread.Sleep(50)
            d += 0.1
        Loop While d <= 1.1
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Process.Start("http://www.garvedex.com.br/")
    End Sub

    ''' <summary>
    ''' Only a non-empty port is required here. The message box appears as soon as Shell has started
    ''' micronucleus, without waiting for it to finish.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim langid As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name

        If ComboBox1.Text = "" Then
            If langid = "en-US" Then
                MsgBox("You should select the serial port where the Attiny is connected")
            End If
            If langid = "pt-BR" Then
                MsgBox("Você deve selecionar a porta onde o Attiny está conectado")
            End If
        Else


            ' Extracted only on this path, but clean_files at load still deletes it, so each run
            ' starts with a fresh copy.
            SaveFromResources(path & "\micronucleus.exe", My.Resources.micronucleus)

            Shell("cmd.exe /c""""" & path & "\micronucleus"" --help""", AppWinStyle.MinimizedFocus)
            If langid = "en-US" Then
                MsgBox("Check the minimized prompt screen. You should connect you board with the flashed Attiny")
            End If
            If langid = "pt-BR" Then
                MsgBox("Veja a tela minimizado do prompt. Você precisa conectar a placa com o Attiny gravado")
            End If


        End If
    End Sub

    ''' <summary>
    ''' Every culture other than pt-BR gets the English prompt, so unlike the button messages this
    ''' confirmation always appears. Only the change to checked prompts; unchecking passes through
    ''' silently.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        Dim langid As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name

        If langid <> "pt-BR" Then
            If CheckBox1.Checked = True Then

                Dim answer As MsgBoxResult
                answer = MsgBox("Are you sure you want to flash your Attiny with 6 pins? You will need a High Voltage Programmer in order to reset the chip again", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "GarveDex ask you to Confirm")
                ' Any answer but Yes unchecks the box, which raises this handler again with Checked
                ' False, so the prompt does not repeat.
                If answer = MsgBoxResult.Yes Then
                Else
                    MsgBox("Action canceled", MsgBoxStyle.Information, "Confirmed")
                    CheckBox1.CheckState = CheckState.Unchecked
                End If

            End If
        End If
        If langid = "pt-BR" Then
            If CheckBox1.Checked = True Then

                Dim answer As MsgBoxResult
                ' The pt-BR prompt adds the Critical icon flag to the same Yes/No question style.
                answer = MsgBox("Você tem certeza que quer gravar seu Attiny com 6 pinos? Você precisará de um gravador de alta voltagem para resetar novamente", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.Critical, "GarveDex pede para você Confirmar")
                If answer = MsgBoxResult.Yes Then
                Else
                    MsgBox("Ação cancelada", MsgBoxStyle.Information, "Confirme")
                    CheckBox1.CheckState = CheckState.Unchecked
                End If

            End If
        End If

    End Sub

    Sub date_pt_BR()
        Dim myDateTime As DateTime = DateTime.Now
        Dim strFileNameOutput As String = myDateTime.ToString("dd/MM/yyyy")
        Dim softwaredate As String
        softwaredate = "01/12/2017"

        If CDate(strFileNameOutput) > CDate(softwaredate) Then
            MsgBox("Este aplicativo está desatualizado. Entre no site do GarveDex e baixe uma versão mais atualizada", MsgBoxStyle.Information, "Já Acabou :o(")
            MsgBox("This software is outdated. Check a new version at GarveDex website", MsgBoxStyle.Information, "Já Acabou :o(")
            Me.Close()
        Else

        End If
    End Sub
    Sub date_en_US()
        Dim myDateTime As DateTime = DateTime.Now
        Dim strFileNameOutput As String = myDateTime.ToString("MM/dd/yyyy")
        Dim softwaredate As String
        softwaredate = "12/01/2017"

        If CDate(strFileNameOutput) > CDate(softwaredate) Then
            MsgBox("This software is outdated. Check a new version at GarveDex website", MsgBoxStyle.Information, "Já Acabou :o(")
            MsgBox("Este aplicativo está desatualizado. Entre no site do GarveDex e baixe uma versão mais atualizada", MsgBoxStyle.Information, "Já Acabou :o(")
            Me.Close()
        Else

        End If
    End Sub
    ''' <summary>
    ''' Removes the same six names that the buttons extract, each only if present. If another
    ''' process still holds a file open, such as avrdude from an earlier window, DeleteFile throws,
    ''' and the exception leaves Form1_Load.
    ''' </summary>
    Sub clean_files()

        Dim file0 As String = path & "\avrdude.conf"
        Dim file1 As String = path & "\avrdude.exe"
        Dim file2 As String = path & "\libusb0.dll"
        Dim file3 As String = path & "\micronucleus.exe"
        Dim file4 As String = path & "\t45_default.hex"
        Dim file5 As String = path & "\t85_default.hex"

        If File.Exists(file0) Then
            My.Computer.FileSystem.DeleteFile(file0)
        End If
        If File.Exists(file1) Then
            My.Computer.FileSystem.DeleteFile(file1)
        End If
        If File.Exists(file2) Then
            My.Computer.FileSystem.DeleteFile(file2)
        End If
        If File.Exists(file3) Then
            My.Computer.FileSystem.DeleteFile(file3)
        End If
        If File.Exists(file4) Then
            My.Computer.FileSystem.DeleteFile(file4)
        End If
        If File.Exists(file5) Then
            My.Computer.FileSystem.DeleteFile(file5)
        End If
    End Sub
End Class
