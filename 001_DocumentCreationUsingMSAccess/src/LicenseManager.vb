Imports System.IO

Module LicenseManager
    Public ReadOnly Property License As License
        Get
            Return _License
        End Get
    End Property
    Private _License As License = Nothing

    Public Sub Initialize()
        Dim Key As String = ReadLicenseKey()
        If String.IsNullOrEmpty(Key) Then
            _License = New License()
        Else
            _License = New License(Key)
        End If
    End Sub

    ''' <summary>
    ''' Stores the license key in a local user file.
    ''' This is to override the multi version storage that is introduced when assemblies
    ''' change.
    ''' </summary>
    Private Sub StoreLicense(Key)
        File.WriteAllText(LicenseKeyFile, Key)
    End Sub

    Private Const LicenseFilename As String = "license.txt"
    Private ReadOnly Property LicenseKeyFile() As String
        Get
            Return Path.Combine(AppSettings.AppDataFolder(), LicenseFilename)
        End Get
    End Property
    ''' <summary>
    ''' Attempts to activate the license.
    ''' </summary>
    ''' <returns>True if activated</returns>
    Friend Function Activate(ByVal Key As String) As Boolean
        If Len(Key) = 0 Then
            Return False
        End If

        Dim NewLicense As License
        Try
            NewLicense = New License(Key)
        Catch ex As Exception
            Return False
        End Try
        StoreLicense(NewLicense.Key)

        _License = NewLicense
        Return True
    End Function

    Friend ReadOnly Property IsLicensed() As Boolean
        Get
            If IsNothing(_License) OrElse
           _License.DaysLeft <= 0 OrElse
           _License.IsUnknownKey Then
                Return False
            End If

            Return True
        End Get
    End Property

    Friend ReadOnly Property LicenseKey() As String
        Get
            Return _License.Key
        End Get
    End Property

    ''' <summary>
    ''' Reads the license. If the file doesn't exist, return the empty string 
    ''' </summary>
    ''' <returns>License string</returns>
    Function ReadLicenseKey() As String

        If File.Exists(LicenseKeyFile) Then
            Return File.ReadAllText(LicenseKeyFile)
        Else
            Return String.Empty
        End If
    End Function

End Module


''' <summary>
''' Invalid keys are accepted as zero days left.
''' </summary>
Class License

    Const cstrTrialLicensePrefix As String = "101" 'In combination with suffix 11 must represent days
    Const cstrTrialLicenseSuffix As String = "00"
    Const cintTrialDays As Integer = 30 '2 digit licence length, therefore max 99
    Private _Key As String
    Private _DaysLeftRaw As Integer = 0
    Private _UnknownKey As Boolean = False
    Private _EndDate As DateTime

    ''' <summary>
    ''' Creates a license class. To create a license pass in a valid key. Invalid keys are set to days left = 0
    ''' </summary>
    Sub New(Optional ByVal Key As String = "")
        'Note that validation must handle gracefully.

        If Key.Length = 0 Then
            _Key = CreateExpiredKey()
            Exit Sub
        End If

        If IsSetupKey(Key) Then
            _Key = CreateTrialKey()
            _DaysLeftRaw = cintTrialDays
            _EndDate = DateAdd("d", cintTrialDays, Today)
        Else
            _Key = Key
        End If

        Try
            _DaysLeftRaw = DaysLeftRaw()
            _UnknownKey = False
        Catch ex As Exception
            _UnknownKey = True
        End Try
    End Sub

    ''' <summary>
    ''' Checks key against constant values in setup key. If the key falls on the chars
    ''' then for the purposes of what they equals mean this function returns true.
    ''' </summary>
    ''' <param name="key">Key to check</param>
    ''' <returns>True if setup constants found.</returns>
    Private Function IsSetupKey(ByVal key As String) As Boolean
        Dim chars As Char() = key.Replace("-", "").ToCharArray()
        Const setupkey As String = "1956"
        Return chars(1) = setupkey(0) AndAlso chars(9) = setupkey(1) AndAlso chars(5) = setupkey(2) AndAlso chars(6) = setupkey(3)
    End Function

    ''' <summary>
    ''' Key being used by the license
    ''' </summary>
    Friend ReadOnly Property Key() As String
        Get
            Return _Key
        End Get
    End Property

    Friend ReadOnly Property EndDate() As String
        Get
            Return _EndDate
        End Get
    End Property

    Friend ReadOnly Property StatusText() As String
        Get
            If DaysLeft > 0 Then
                Return "Your license is valid until " & EndDate.ToString
            ElseIf IsUnknownKey Then
                Return "Your license is unknown, please contact support"
            ElseIf HasExpired Then
                If IsTrialLicense Then
                    Return "Your trial license has expired"
                Else
                    Return "Your license has expired"
                End If

            End If

            Return ""
        End Get
    End Property
    Friend ReadOnly Property IsUnknownKey() As Boolean
        Get
            Return _UnknownKey
        End Get
    End Property

    Friend ReadOnly Property IsTrialLicense() As Boolean
        Get
            Try
                If Left(Key, 3) = cstrTrialLicensePrefix Then
                    Return True
                End If
            Catch ex As Exception
            End Try
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Number of days (integer) of days left (including today).If key is invalid then 0.
    ''' </summary>
    ''' <returns>Integer</returns>
    Private Function DaysLeftRaw() As Integer

        _EndDate = DecodeDate(Key)

        Return DateDiff("d", Today, _EndDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
    End Function

    ''' <summary>
    ''' Check whether the license is valid, if not valid then DaysLeft is zero (0)
    ''' </summary>
    ''' <returns>Boolean value</returns>
    Friend ReadOnly Property HasExpired() As Boolean
        Get
            Return (DaysLeft = 0)
        End Get
    End Property

    ''' <summary>
    ''' Number of days (integer) of days left (including today).If key is invalid then 0.
    ''' </summary>
    ''' <returns>Integer</returns>
    Friend ReadOnly Property DaysLeft() As Integer
        Get
            Dim intDaysLeft As Integer = _DaysLeftRaw
            Return (If(intDaysLeft < 0, 0, intDaysLeft))
        End Get
    End Property

    Private Function CreateTrialKey() As String
        Return EncodeDate(DateAdd("d", cintTrialDays, Today))
    End Function

    Private Function CreateExpiredKey() As String
        Dim dt As DateTime = CDate(Nothing)

        Return EncodeDate(dt)
    End Function

    Friend Function IsActive() As Boolean
        If DaysLeftRaw() <= 0 Then
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Given a license date key return the license date. Any non valid key
    ''' returns a nothing date
    ''' </summary>
    ''' <returns>Date </returns>
    Friend Function DecodeDate(ByVal dt As String) As DateTime
        Dim dtFinalDate As DateTime = CDate(Nothing) 'expires / does not exist
        Dim strKey As String = dt.Replace("-", "")

        Try
            Dim numString As String = strKey.Substring(3, 1) +
                                       strKey.Substring(7, 1) +
                                       strKey.Substring(9, 1) +
                                       strKey.Substring(5, 1) +
                                       strKey.Substring(1, 1)

            Dim numInteger As Integer = 0

            If Integer.TryParse(numString, numInteger) Then
                numInteger = numInteger Xor &H3E8
                dtFinalDate = DateTime.FromOADate(numInteger).Date

                If dtFinalDate.AddDays(-366) > Now Then
                    dtFinalDate = CDate(Nothing)
                End If

            End If
        Catch

        End Try

        Return dtFinalDate
    End Function

    Friend Shared Function EncodeDate(ByVal dt As DateTime) As String
        Dim strBase As String = Guid.NewGuid().ToString().Replace("-", "A").Substring(0, cintTrialDays).ToUpper()
        Dim numDate As Integer = Convert.ToInt32(dt.ToOADate) Xor &H3E8
        ' Five digits always: the empty date of an expired key encodes to 1000.
        Dim strNumDate As String = numDate.ToString("00000")
        Dim charsBase As Char() = strBase.ToCharArray()

        charsBase(3) = strNumDate(0)
        charsBase(7) = strNumDate(1)
        charsBase(9) = strNumDate(2)
        charsBase(5) = strNumDate(3)
        charsBase(1) = strNumDate(4)

        charsBase(Charsbase.Count() - 2) = cstrTrialLicenseSuffix.Substring(0, 1) 'the 2 digit length of the suffix must match cintTrialDays
        charsBase(Charsbase.Count() - 1) = cstrTrialLicenseSuffix.Substring(1, 1)

        Dim strResult As String = New String(charsBase)
        Dim strRegex As String = System.Text.RegularExpressions.Regex.Replace(strResult, ".{6}", "$0-")

        Return strRegex.Remove((strRegex.Length - 1))
    End Function
End Class
