Imports Microsoft.Win32

''' <summary>
''' Gates program start behind a trial or an activation code. Main checks the stored activation code
''' and either runs the program at once or shows the trial screen, which counts runs and days from
''' values kept scrambled in HKEY_CURRENT_USER. The four properties are the only path to that
''' registry key: each read unscrambles and each write scrambles. An activation code is valid when
''' its last 16 characters equal an MD5-derived string built from its first four characters, the
''' reference code and PRIVATE_KEY.
''' </summary>
Module MainModule
    ' Serial number and security globals
    Private Const SECURITY_GUID As String = "{55A84F2C-9D11-43a1-AE3D-2CBBBF28E0F1}"
    Private Const SECURITY_KEY As String = "Software\\Classes\\CLSID\\" & SECURITY_GUID & "\\Security"
    ''' <summary>
    ''' This holds 32 characters, so index 16 is the halfway point used by ScrambleCharacter; the
    ''' first 10 are digits and the last 22 are letters, which the random helpers rely on.
    ''' </summary>
    Const VALID_CHARACTERS As String = "0123456789ABCDEFGHJKLMNPQRTUVWXY"
    Const HASH_KEY_LENGTH As Integer = 20
    Const HASH_PREFIX_LENGTH As Integer = 4
    Const TRIAL_DAYS As Integer = 10
    Const TRIAL_ACTIVATIONS As Integer = 50

    Private PRIVATE_KEY As String = "55A84F2C"


    '*
    '* Returns a random number between 0 and 10
    '*
    Private Function GetRandomNumber() As Char
        ' Int(10 * Rnd()) yields 0 to 9, picking one of the ten digit characters.
        Return VALID_CHARACTERS.Chars(Int(10 * Rnd()))
    End Function


    '*
    '* Returns a random letter between TRIAL_DAYS and VALID_CHARACTERS.length
    '*
    Private Function GetRandomLetter() As Char
        ' Int(22 * Rnd()) yields 0 to 21, and adding TRIAL_DAYS (10) shifts it to indexes 10 to
        ' 31, which are all letters.
        Return VALID_CHARACTERS.Chars(Int(22 * Rnd()) + TRIAL_DAYS)
    End Function


    '*
    '* Create a serial number
    '*
    Private Function CreateReferenceCode() As String
        Dim sCoupon As String
        ' The result is always two letters followed by two digits, for example KX47.
        sCoupon = sCoupon & GetRandomLetter()
        sCoupon = sCoupon & GetRandomLetter()
        sCoupon = sCoupon & GetRandomNumber()
        sCoupon = sCoupon & GetRandomNumber()
        Return sCoupon
    End Function


    '*
    '* Scramble an individual character
    '*
    Public Function ScrambleCharacter(ByVal c As Char) As Char
        ' Rotates by half the set: '0' (index 0) becomes 'G' (index 16), and 'G' becomes '0' again
        ' because 32 mod 32 is 0; characters outside VALID_CHARACTERS, including lowercase ones,
        ' pass through unchanged.
        Dim index As Integer = VALID_CHARACTERS.IndexOf(c)
        If index >= 0 Then
            index += VALID_CHARACTERS.Length / 2
            index = index Mod VALID_CHARACTERS.Length
            c = VALID_CHARACTERS.Chars(index)
        End If
        Return c
    End Function


    '*
    '* Scramble entire string
    '*
    Public Function Scramble(ByVal s As String) As String
        Dim sout As String = New String("")
        Dim i As Integer
        For i = 0 To s.Length - 1
            sout = sout & ScrambleCharacter(s.Chars(i))
        Next
        Return sout
    End Function


    '*
    '* Since Scramble() simply subtracts or adds half of the character
    '* sequence - calling scramble on the scrambled string should restore
    '* it to original state.
    '*
    Private Function Unscramble(ByVal s As String) As String
        Return Scramble(s)
    End Function


    '*
    '* Initialize the security key in the registry
    '*
    Private Sub CreateSecurityKey()
        ' Once ReferenceCode is non-empty, TrialMode skips this on later launches; each assignment
        ' goes through SetKeyValue and writes to the registry.
        ActivationCount = "0"
        TrialStart = Date.Now.ToShortDateString
        ReferenceCode = CreateReferenceCode()
        ActivationCode = ""
    End Sub


    '*
    '* Retrieve registry setting from the security area
    '*
    Private Function GetKeyValue(ByVal value As String) As String
        Dim key As RegistryKey
        Dim svalue As String = New String("")

        ' The key is opened read-only; a missing key or value gives an empty string, which
        ' unscrambles to an empty string.
        key = Registry.CurrentUser.OpenSubKey(SECURITY_KEY)
        If Not key Is Nothing Then
            svalue = key.GetValue(value, "")
            key.Close()
        End If
        Return Unscramble(svalue)
    End Function


    '*
    '* Set registry string in the security area
    '*
    Private Sub SetKeyValue(ByVal value As String, ByVal data As String)
        Dim key As RegistryKey
        data = Scramble(data)
        ' The key is opened writable first, and CreateSubKey is used only when it does not exist
        ' yet.
        key = Registry.CurrentUser.OpenSubKey(SECURITY_KEY, True)
        If key Is Nothing = True Then
            key = Registry.CurrentUser.CreateSubKey(SECURITY_KEY)
        End If
        If Not key Is Nothing Then
            key.SetValue(value, data)
            key.Close()
        End If
    End Sub


    '*
    '* Key data setters/getters
    '*
    Public Property ActivationCount() As String
        Get
            ' Value1 to Value4 hold the scrambled activation count, trial start date, reference
            ' code and activation code.
            Return GetKeyValue("Value1")
        End Get
        Set(ByVal Value As String)
            SetKeyValue("Value1", Value)
        End Set
    End Property

    Public Property TrialStart() As String
        Get
            Return GetKeyValue("Value2")
        End Get
        Set(ByVal Value As String)
            SetKeyValue("Value2", Value)
        End Set
    End Property

    Public Property ReferenceCode() As String
        Get
            Return GetKeyValue("Value3")
        End Get
        Set(ByVal Value As String)
            SetKeyValue("Value3", Value)
        End Set
    End Property

    Public Property ActivationCode() As String
        Get
            Return GetKeyValue("Value4")
        End Get
        Set(ByVal Value As String)
            SetKeyValue("Value4", Value)
        End Set
    End Property


    '*
    '* Increments the number of program activations
    '*
    Private Function IncrementActivationCount()
        Dim count As Integer
        ' CInt needs a numeric stored count; CreateSecurityKey seeds it with "0".
        count = CInt(ActivationCount)
        count = count + 1
        ActivationCount = count.ToString
    End Function


    '*
    '* Check for activations
    '*
    Private Sub CheckActivations(ByRef dialog As TrialScreen)
        Dim runs As Integer
        ' Example: with 47 stored activations runs is 3; at 50 or more it is 0 or below, so the
        ' label turns red and ButtonTry is disabled.
        runs = TRIAL_ACTIVATIONS - CDbl(ActivationCount)
        If runs <= 0 Then
            dialog.LabelActivationsLeft.ForeColor = Drawing.Color.Red
            dialog.ButtonTry.Enabled = False
        End If
        dialog.LabelActivationsLeft.Text = runs.ToString
    End Sub


    '*
    '* Check Days Left
    '*
    Private Sub CheckDaysLeft(ByRef dialog As TrialScreen)
        Dim days As Integer
        Dim start, expires As Date
        start = Date.Parse(TrialStart)
        expires = start.AddDays(TRIAL_DAYS)
        ' Example: a trial started on day 1 expires on day 11; on day 8 this gives 3, and from day
        ' 11 on it is 0 or less, which disables ButtonTry.
        days = expires.Subtract(Date.Today).Days
        If days <= 0 Then
            dialog.LabelDaysLeft.ForeColor = Drawing.Color.Red
            dialog.ButtonTry.Enabled = False
        End If
        dialog.LabelTrialStart.Text = start.ToShortDateString
        dialog.LabelTrialExpires.Text = expires.ToShortDateString
        dialog.LabelDaysLeft.Text = days.ToString
    End Sub


    '*
    '* Gets the hash string for a given input string
    '*
    Private Function GetHashString(ByVal input As String) As String
        ' MD5 gives 16 bytes, and each byte mod 32 picks one character, so byte 200 gives index 8
        ' ('8') and byte 45 gives index 13 ('D'); the result is 16 characters.
        Dim inputBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(input)
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim hashBytes As Byte() = md5.ComputeHash(inputBytes)
        Dim hashString As String
        Dim i As Integer
        hashString = New String("")
        For i = 0 To 15
            hashString += VALID_CHARACTERS.Chars(hashBytes(i) Mod VALID_CHARACTERS.Length)
        Next
        Return hashString
    End Function


    '*
    '* Returns true if the activation code is consistent with
    '* the reference
    '*
    Public Function ValidActivationCode() As Boolean
        Dim code, prefix, hash As String
        code = ActivationCode
        ' 20 is the 4-character prefix plus the 16-character hash; an empty or missing code fails
        ' here.
        If code.Length <> HASH_KEY_LENGTH Then Return False
        prefix = code.Substring(0, HASH_PREFIX_LENGTH)
        ' The prefix comes from the code itself, so any four characters pass as long as the rest
        ' matches the hash of prefix, ReferenceCode and PRIVATE_KEY.
        hash = GetHashString(prefix & ReferenceCode & PRIVATE_KEY)
        Return (code = (prefix & hash))
    End Function


    '*
    '* Trial mode dialog
    '*
    Private Sub TrialMode()
        Dim form As TrialScreen
        ' An empty reference code means no security values have been stored yet.
        If ReferenceCode = "" Then
            CreateSecurityKey()
        End If
        form = New TrialScreen
        form.TextBoxReferenceCode.Text = ReferenceCode
        CheckActivations(form)
        CheckDaysLeft(form)
        ' OK starts the program; a valid activation code at this point leaves the run count alone,
        ' and otherwise one trial activation is used up.
        If form.ShowDialog = DialogResult.OK Then
            If ValidActivationCode() = False Then
                IncrementActivationCount()
            End If
            RunProgram()
        End If
    End Sub


    '*
    '* Run program
    '*
    Private Sub RunProgram()
        Dim form As SplashScreen
        form = New SplashScreen
        ' ShowDialog blocks until the splash closes; then Application.Run runs MainForm's message
        ' loop until that form closes.
        form.ShowDialog()
        Application.Run(New MainForm)
    End Sub


    '*
    '* The main entry point for the application.
    '*
    <STAThread()> Sub Main()
        ' Seeds Rnd so the reference code that CreateSecurityKey generates is not the same fixed
        ' sequence on each launch.
        Randomize()
        If ValidActivationCode() Then
            RunProgram()
        Else
            TrialMode()
        End If
    End Sub
End Module
