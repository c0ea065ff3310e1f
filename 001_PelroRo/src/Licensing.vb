''' <summary>
''' Checks a developer key and user name when the license is loaded and records the outcome in
''' module flags. LoadLicense checks the lengths, copies the user name into key, runs the developer
''' key through Decrypt and looks for a fixed phrase. On success it sets lic and clears licfailed;
''' otherwise it shows a message, opens the support page and ends the process. Decrypt reads key, so
''' key has to be set first.
''' </summary>
Public Module Licensing

    Friend keyappend As String = "PELROROKEY"
    ''' <summary>
    ''' Filled by LoadLicense from the user name, and cycled character by character in Decrypt.
    ''' </summary>
    Friend key As String = ""

    Friend lic As Boolean = False

    Friend licfailed As Boolean = False


    Public Function LoadLicense(ByVal DevKey As String, ByVal Username As String) As Boolean
        Threading.Thread.Sleep(1000) 'Improve security by adding 1 second delay before the license is loaded
        Dim ign As Boolean = False
        If DevKey.Length < 1 Then ign = True
        If Username.Length < 1 Then ign = True
        If Username.Length > 21 Then ign = True
        If ign = False Then
            key = Username
        End If
        Dim vkey As Long
        Try
            vkey = CType("0." & DevKey, Integer)
            ign = False
        Catch ex As Exception
            ign = True
        End Try
        ' All three must hold: the phrase appears, no earlier check flagged the input, and the key
        ' is at most 319 characters.
        If Decrypt(DevKey).ToString().Contains("WELCOME TO PELRORO") And ign = False And DevKey.Length < 320 Then
            'LICENSE WAS VALID
            lic = True
            demo = False
            licfailed = False
            Return True
        Else
            'INVALID
            '' SHOW NAG SCREEN
            'END APPLICATION
            demomessageshown = True
            MsgBox("The license you provided was invalid. Please visit our support page for more information. The application will now terminate", MessageBoxStyle.Ok, "PelroRo - LICENSE ERROR")
            lic = False
            demo = True
            licfailed = True

            Dim CurrentProcess As Process
            CurrentProcess = Process.GetCurrentProcess
            GoToLink("http://www.vendor.example/support")

            CurrentProcess.Kill()
            Return False
        End If

    End Function
    ''' <summary>
    ''' Splits the text into three-character groups and turns each into a number. It subtracts the
    ''' character code of the next key character, cycling through key, halves the result and turns
    ''' it into a character. A length that is not a multiple of three, a non-numeric group or an
    ''' empty key throws, and the catch then returns "ERROR".
    ''' </summary>
    Friend Function Decrypt(ByVal text As String)
        Try

            Dim input As String = text
            Dim bitlist As New List(Of String)
            Dim len As Integer = input.Length
            Dim keyleng As Integer = key.Length

            Dim final As String = ""


            Dim i As Integer = 0
            Dim x As Integer = 0
            While (i < len)
                bitlist.Add(text.Substring(i, 3))
                i += 3
                x += 1
            End While
            len = bitlist.Count

            keyleng = key.Length
            final = ""
            i = 0
            x = 0
            While (i < len)
                If x = keyleng Then x = 0
                Dim cu As String = bitlist.Item(i)
                Dim nextval = (cu - Asc(key.ToCharArray.GetValue(x)))
                nextval /= 2
                final &= Chr(nextval)
                i += 1
                x += 1

            End While

            Return final

        Catch ex As Exception
            Return "ERROR"
        End Try
    End Function
    ''' <summary>
    ''' Starts the address as a process so the system opens it with its default handler.
    ''' </summary>
    Friend Sub GoToLink(ByVal url As String)
        Dim start As New ProcessStartInfo(url)
        ' Mono cannot open a web address itself, so on Linux the desktop's opener is started with it.
        If Environment.OSVersion.Platform = PlatformID.Unix Then start = New ProcessStartInfo("xdg-open", url)
        Process.Start(start)
    End Sub


End Module
