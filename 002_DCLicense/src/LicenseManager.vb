' Manages one license key kept as text in the file at LicenseKeyFile and shows its state in
' WinForms controls that the host assigns to the properties. Activate verifies a key through
' LicenseClient, writes it to that file and then calls RefreshLicenseDialog to update the label,
' text box and button. The other methods read the key back from the file on every call and ask
' LicenseClient for status or record a usage. Day licenses and count-limited licenses are handled
' on separate branches. TestLicenseFailure sets the LicenseFailure and LicenseMissing flags, and
' CanUseLicense and LicenseRemainingMessage check LicenseFailure.
Imports System.IO
Imports System.Threading.Tasks
Imports System.Windows.Forms


Public Class LicenseManager

    ''' <summary>
    ''' Appended to the purchase prompts in LicenseRemainingMessage.
    ''' </summary>
    Public Const cstrDoYouWantToBuyNewLicense As String = "Do you want to buy a new license?"

    Property LicenseKeyFile As String = String.Empty ' Path to location where license is stored

    Property LicenseStatus As String = String.Empty

    Property LicenseKey As String = String.Empty

    Property ActivateButton As Button ' Button for activating a license. Disabled when valid license applied.

    Property LicenseKeyTextBox As TextBox ' Textbox for setting license keys

    Property LicenseStatusLabel As Label



    ''' <summary>
    ''' Set only by TestLicenseFailure when the status check returns Nothing; nothing here clears
    ''' it. While True, CanUseLicense returns False and LicenseRemainingMessage shows nothing.
    ''' </summary>
    Property LicenseFailure As Boolean

    ''' <summary>
    ''' Set by TestLicenseFailure when the key file is absent or empty.
    ''' </summary>
    Property LicenseMissing As Boolean

    'Function used by in case we need just the license string for other functions
    Public Function CurrentLicenseKey() As String
        ' Every caller reads the key fresh from disk, so a key written by Activate is seen at
        ' once; with no file the result is empty and callers treat that as no license.
        If File.Exists(Me.LicenseKeyFile) Then

            Return File.ReadAllText(Me.LicenseKeyFile)
        End If
        Return String.Empty

    End Function


    ' Update control to specify that data is awaited

    Private Sub SetLicenseStatusToRetrievinglicensedata()
        LicenseStatusLabel.Text = "Retrieving license data ..."
    End Sub

    ' verify whether license can be contacted, if ok then load and display data
    Public Async Function VerifyLicense(Optional License As String = "") As Task(Of Boolean)
        Dim lvrResult As LicenseClient.LicenseVerificationResult
        ' Len returns 0 for both Nothing and an empty string, so either one makes it fall back to
        ' the stored key.
        If Len(License) = 0 Then
            License = CurrentLicenseKey()
        End If


        'Perform/Wait for verification of licensekey 

        lvrResult = Await LicenseClient.VerifyLicense(License)

        ' Only lvrVerifiedOK counts as valid; every other result is shown to the user as text and
        ' gives False.
        If lvrResult = LicenseClient.LicenseVerificationResult.lvrVerifiedOK Then

            Return True

        End If
        MessageBox.Show(LicenseClient.LicenseNOKToString(lvrResult))

        Return False

    End Function

    ''' <summary>
    ''' As an Async Sub it returns to its caller at the first Await, so LicenseFailure can still
    ''' change after the call appears to finish.
    ''' </summary>
    Public Async Sub TestLicenseFailure()
        ' This function check if there is a failure license
        ' This is required for the old licensing system as the
        'switchover requires creating a new license for in flight licensees.

        Dim snaresponse As SNA_Response
        Dim License As String

        License = CurrentLicenseKey()
        If String.IsNullOrEmpty(License) Then
            Me.LicenseMissing = True
        Else

            snaresponse = Await LicenseClient.CheckLicenseStatus(License)

            ' A Nothing response is the failure signal; LicenseClient.FailureCause supplies the
            ' reason that is shown.
            If snaresponse Is Nothing Then
                Me.LicenseFailure = True
                MessageBox.Show(LicenseClient.FailureCauseToString(LicenseClient.FailureCause()))
            End If
        End If

    End Sub
    ' Takes Document Definitions Remaining for specific license
    Public Async Function UseLicense() As Task(Of Integer)

        Dim response As SNA_Response
        Dim License As String
        Dim remaining As Integer

        License = CurrentLicenseKey()

        ' The usage is recorded before the license type is checked, so day licenses are recorded
        ' too.
        response = Await LicenseClient.RecordUsage(License)

        ' -1 marks a day license, which has no usage count; for other keys the count comes from
        ' the response to the usage just recorded.
        If LicenseClient.IsDayLicense(License) Then
            'No remaining usages for day licenses
            remaining = -1
        Else
            remaining = response.data.activations_left
        End If

        Return remaining
    End Function

    ''' <summary>
    ''' The String result is Nothing on every path; the user sees the outcome through message boxes
    ''' and the status label.
    ''' </summary>
    Public Async Function LicenseRemainingMessage() As Task(Of String)
        'Shows a message stating number of available usages left on current license
        'The assumption here is that LicenseManager.CanUseLicense() has returned True
        ' This is required as DayLicenses are invalidated the whole of the day thereafter.

        Dim currentKey As String
        Dim licenseResponse As SNA_Response

        Try
            licenseResponse = Await LicenseClient.CheckLicenseStatus(Me.CurrentLicenseKey)
            If licenseResponse Is Nothing Then
            Else
                If Me.LicenseFailure Then
                    ' handle elsewhere

                Else
                    currentKey = Me.CurrentLicenseKey

                    If LicenseClient.IsDayLicense(currentKey) Then
                        With licenseResponse.data
                            If .activations_left = 0 Then
                                ' activations(0).instance holds the day the day license was used;
                                ' if it equals today's ordinal from LicenseClient, the license is
                                ' still valid today.
                                If .activations(0).instance = LicenseClient.OrdinalDate(Today) Then
                                    MessageBox.Show("TODO: create docs 1", Application.ProductName)
                                Else
                                    ' Ordinal2Date turns the stored instance back into a date for
                                    ' the message.
                                    If DialogResult.Yes = MessageBox.Show("Document Creation day license " & currentKey & "has been used on " & CStr(LicenseClient.Ordinal2Date(CInt(.activations(0).instance))) & Environment.NewLine & cstrDoYouWantToBuyNewLicense,
                                                                       Application.ProductName, MessageBoxButtons.YesNo) Then
                                    End If
                                End If
                            Else
                                ' A day license with activations left has not been used yet, so
                                ' the key is copied into LicenseKey and the text box.
                                Me.LicenseStatusLabel.Text = "This Document Creation day license has not yet been used"
                                Me.LicenseKey = currentKey
                                If Not Me.LicenseKeyTextBox Is Nothing Then
                                    Me.LicenseKeyTextBox.Text = Me.LicenseKey
                                End If
                            End If
                        End With
                    Else
                        If licenseResponse.data.activations_left = 0 Then
                            ' Make a record usage call
                            licenseResponse = Await LicenseClient.RecordUsage(currentKey)

                            ' This prompt appears when a count-limited license has no usages left.
                            If DialogResult.Yes = MessageBox.Show("The new process is not created as there are no remaining usages." &
                                                                    "Do you want to buy a new license?",
                                                                  Application.ProductName, MessageBoxButtons.YesNo) Then


                            End If
                        Else
                            MessageBox.Show("'TODO: create docs 2")

                            Dim thresholdLimit As Integer
                            ' Only limits 50, 20 and 10 have a warning threshold; any other limit
                            ' leaves thresholdLimit at 0, so the warning shows only when
                            ' activations_left is 0 or less.
                            Select Case licenseResponse.data.activation_limit
                                Case 50
                                    thresholdLimit = 10
                                Case 20
                                    thresholdLimit = 7
                                Case 10
                                    thresholdLimit = 4
                            End Select

                            ' Placeholder that Replace swaps for the remaining count in the prompt
                            ' text.
                            Dim tempString As String = "[x]"

                            ' Example: limit 20 gives threshold 7; with 7 left the prompt reads
                            ' "You have 7 remaining usages"; with 8 left there is no prompt.
                            If licenseResponse.data.activations_left <= thresholdLimit Then
                                If DialogResult.Yes = MessageBox.Show(Replace("You have [x] remaining usages, " & Environment.NewLine &
                                                                           cstrDoYouWantToBuyNewLicense, tempString, licenseResponse.data.activations_left), Application.ProductName, MessageBoxButtons.YesNo) Then

                                End If
                            End If

                        End If


                    End If


                End If
            End If
        Catch ex As Exception
            ' Any exception, including a null data member, is shown in full instead of being
            ' passed up to the caller.
            MessageBox.Show(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Returns False by default on every path that ends without a Return: a Nothing response,
    ''' LicenseFailure set, a count license with 0 left, or a caught exception.
    ''' </summary>
    Public Async Function CanUseLicense() As Task(Of Boolean)

        Dim snaResponse As SNA_Response
        Dim license As String
        Try

            snaResponse = Await LicenseClient.CheckLicenseStatus(Me.CurrentLicenseKey)

            If Not snaResponse Is Nothing Then

                If Not Me.LicenseFailure Then
                    license = Me.CurrentLicenseKey
                    ' Example: a day license with activations_left 0 used today gives True; used
                    ' on an earlier day gives False; with activations left it gives True because
                    ' first use is still open.
                    If LicenseClient.IsDayLicense(license) Then
                        With snaResponse.data
                            If .activations_left = 0 Then
                                'test that day is today (this is true when day license has already been used today)
                                If .activations(0).instance = LicenseClient.OrdinalDate(Today) Then
                                    Return True
                                End If
                                Return False
                            End If
                            Return True
                        End With


                    End If

                    ' Count-limited licenses are usable while at least one activation remains.
                    If snaResponse.data.activations_left > 0 Then
                        Return True
                    End If

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Function


    ' Activate current license, can be called from a separate thread
    Public Async Sub Activate(ByVal strLicense As String)
        Dim strNewKey As String
        Dim bLicenseIsValid As Boolean

        Dim fsLicenseKey As FileStream
        Dim btBuffer() As Byte

        Dim response As SNA_Response


        ' Verify and set new license key
        bLicenseIsValid = Await VerifyLicense(strLicense)

        If bLicenseIsValid Then

            If Not File.Exists(Me.LicenseKeyFile) Then
                ' File.Create creates a new file or truncates an existing one, so the new key
                ' replaces any old contents on both branches.
                fsLicenseKey = File.Create(Me.LicenseKeyFile)
            Else
                fsLicenseKey = File.Create(Me.LicenseKeyFile)
            End If

            strNewKey = strLicense
            ' GetBytes does not add the byte-order mark, so the file holds only the key text,
            ' which CurrentLicenseKey reads back with ReadAllText.
            btBuffer = (New System.Text.UTF8Encoding(True)).GetBytes(strNewKey)

            fsLicenseKey.Write(btBuffer, 0, btBuffer.Length)
            ' The stream must be closed before the status call and refresh read the file again.
            fsLicenseKey.Close()

            response = Await LicenseClient.CurrentSNA_Response(Me.LicenseKeyFile)
            RefreshLicenseDialog()

        End If

    End Sub

    ' Refresh license dialog
    Public Async Sub RefreshLicenseDialog()
        Dim response As SNA_Response
        Dim strLicense As String = String.Empty

        ' The key file is read once here and again below, so an empty file shows "No license
        ' available" and nothing is fetched.
        If Len(Me.CurrentLicenseKey) = 0 Then
            Me.LicenseStatusLabel.Text = "No license available"
        Else
            SetLicenseStatusToRetrievinglicensedata()

            strLicense = Me.CurrentLicenseKey

            response = Await LicenseClient.CurrentSNA_Response(Me.LicenseKeyFile)
            ' A Nothing response puts the failure cause in the label in place of the interim
            ' "Retrieving" text.
            If response Is Nothing Then
                Me.LicenseStatusLabel.Text = LicenseClient.FailureCauseToString(LicenseClient.FailureCause())
            Else

                With response
                    ' If success is False, the label keeps the "Retrieving license data ..." text
                    ' and no controls change.
                    If .success Then
                        If LicenseClient.IsDayLicense(strLicense) Then
                            Me.LicenseKey = strLicense
                            If Not Me.LicenseKeyTextBox Is Nothing Then
                                Me.LicenseKeyTextBox.Text = Me.LicenseKey
                            End If

                            With .data
                                If .activations_left = 0 Then
                                    ' A day license used today locks the text box for the rest of
                                    ' the day; one used on another day only reports that date.
                                    If .activations(0).instance = LicenseClient.OrdinalDate(Today) Then
                                        Me.LicenseStatusLabel.Text = "This Document Creation day license is valid today, the whole day"
                                        Me.LicenseKeyTextBox.Enabled = False ' Not editable as we have a valid day license
                                    Else
                                        Me.LicenseStatusLabel.Text = "This Document Creation day license has been used on " + LicenseClient.Ordinal2Date(.activations(0).instance)
                                    End If
                                Else
                                    Me.LicenseStatusLabel.Text = "This Document Creation day license has not yet been used"
                                    Me.LicenseKey = strLicense
                                    If Not Me.LicenseKeyTextBox Is Nothing Then
                                        Me.LicenseKeyTextBox.Text = Me.LicenseKey
                                    End If
                                End If

                            End With
                            ' Once the server reports success for a day license, the Activate
                            ' button is disabled, whatever its usage state.
                            If Not Me.ActivateButton Is Nothing Then
                                Me.ActivateButton.Enabled = False
                            End If
                        Else
                            With .data
                                If .activations_left = 0 Then
                                    ' This message uses activation_limit as the total number of
                                    ' usages.
                                    Me.LicenseStatusLabel.Text = "All " & CStr(.activation_limit) & " Document Creation definition usages for key" & strLicense & " have been used"
                                Else
                                    ' test for status percentage left

                                    Me.LicenseStatusLabel.Text = CStr(.activations_left) & " out of " & CStr(.activation_limit) & " Document Creation definition usages remaining"

                                    Me.LicenseKey = strLicense
                                    If Not Me.LicenseKeyTextBox Is Nothing Then
                                        Me.LicenseKeyTextBox.Text = Me.LicenseKey
                                        Me.LicenseKeyTextBox.Enabled = False
                                    End If
                                End If
                                ' For count licenses the Activate button is disabled on success,
                                ' whether usages remain or not.
                                If Not Me.ActivateButton Is Nothing Then
                                    Me.ActivateButton.Enabled = False
                                End If
                            End With
                        End If
                    End If
                End With


            End If

        End If
    End Sub

End Class
