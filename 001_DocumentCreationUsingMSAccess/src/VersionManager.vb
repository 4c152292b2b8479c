' Checks on a background thread whether a newer release has been published and offers to open the
' download page. CheckVersions starts the thread, and CheckVersionsBackgroundThread downloads the
' remote version text. It compares the first line of that text, read as main.minor, with a copy
' cached in the app data folder, then overwrites the cache with the remote text. The cache file is
' the only state kept between runs.
Imports System.Windows.Forms

Public Class VersionManager

	Private Shared _webVersionFile As String = "https://updates.example//version.txt"
	Private Shared _localVersionFile As String = IO.Path.Combine(AppSettings.AppDataFolder(), "version.txt")
	Private Shared _downloadPage As String = "https://updates.example//download"

	Friend Shared Sub CheckVersions()
		Try
			' Runs the network call off the calling thread so a slow or unreachable server cannot
			' hold up the caller.
			Dim checkThread = New Threading.Thread(Sub() Call CheckVersionsBackgroundThread())

			checkThread.Start()
		Catch ex As Exception
			Helper.ReportError(ex, "There was an error in {0}. This may be due to a programming bug.", NameOf(CheckVersions), "The action you requested was not performed.", "")
		End Try
	End Sub

	Friend Shared Sub CheckVersionsBackgroundThread()
		Dim webVersionContents As String = ""
		Dim localVersionContents As String = ""
		Dim wc As New System.Net.WebClient

		Try
#Disable Warning BC42016
			Using stream As IO.Stream = wc.OpenRead(_webVersionFile)
#Enable Warning BC42016
				Using sr As New IO.StreamReader(stream)
					webVersionContents = sr.ReadToEnd

				End Using

			End Using

		Catch ex As Exception
			' Any download failure ends the check silently and leaves the cached file untouched.
			Return
		End Try

		If Not String.IsNullOrEmpty(webVersionContents) Then

			' With no cached file, as on a first run, there is no comparison or prompt, and the
			' remote text is only saved below.
			If IO.File.Exists(_localVersionFile) Then

				Using sr As New IO.StreamReader(_localVersionFile)
					localVersionContents = sr.ReadToEnd

				End Using

				Dim newerVersion As Boolean = False
				Dim webMainVersion As Integer = 0
				Dim webMinorVersion As Integer = 0
				Dim compMainVersion As Integer = 0
				Dim compMinorVersion As Integer = 0
				Dim webLine1 As String = Nothing

				Try
					' Line one holds the version number, and line two, if present, is a note added
					' to the prompt.
					Dim webLines As String() = webVersionContents.Split(New String() {vbLf, vbCrLf}, StringSplitOptions.None)


					If webLines.Length > 0 Then

						If webLines(0).Contains(".") Then
							' Parts that are missing or fail to parse stay 0, because the TryParse
							' results are not checked.
							Integer.TryParse(webLines(0).Split("."c)(0), Globalization.NumberStyles.Any, New Globalization.CultureInfo("en-US"), webMainVersion)
							Integer.TryParse(webLines(0).Split("."c)(1), Globalization.NumberStyles.Any, New Globalization.CultureInfo("en-US"), webMinorVersion)

						Else
							Integer.TryParse(webLines(0), Globalization.NumberStyles.Any, New Globalization.CultureInfo("en-US"), webMainVersion)

						End If

					End If


					If webLines.Length > 1 Then
						webLine1 = webLines(1)

					End If

					Dim compLines As String() = localVersionContents.Split(New String() {vbLf, vbCrLf}, StringSplitOptions.None)


					If compLines.Length > 0 Then

						If compLines(0).Contains(".") Then
							Integer.TryParse(compLines(0).Split("."c)(0), Globalization.NumberStyles.Any, New Globalization.CultureInfo("en-US"), compMainVersion)
							Integer.TryParse(compLines(0).Split("."c)(1), Globalization.NumberStyles.Any, New Globalization.CultureInfo("en-US"), compMinorVersion)

						Else
							Integer.TryParse(compLines(0), Globalization.NumberStyles.Any, New Globalization.CultureInfo("en-US"), compMainVersion)

						End If

					End If

					' The main part decides first and the minor part only breaks ties: web "3"
					' against cached "2.9" gives 3 > 2, so newer; "2.3" against "2.1" has equal
					' mains and 3 > 1, so newer.
					If webMainVersion > compMainVersion Then
						newerVersion = True
					ElseIf webMainVersion = compMainVersion AndAlso webMinorVersion > compMinorVersion Then
						newerVersion = True
					End If

					If newerVersion Then
						Dim msg As String = "A new version of Document Creation is available" & Environment.NewLine

						If Not String.IsNullOrEmpty(webLine1) Then
							msg &= webLine1 & Environment.NewLine
						End If

						msg &= "Do you want to download the new version?"

						If MessageBox.Show(Connect.Handle, msg, "CALVETRO Document Creation", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
							Process.Start(_downloadPage)
						End If
					End If
				Catch ex As Exception

				End Try

			End If

			' Rewrites the cache whenever the remote text differs, so the next check compares
			' against what was just seen and does not prompt again for the same release.
			If webVersionContents <> localVersionContents Then

				Using sw As New IO.StreamWriter(_localVersionFile)
					sw.Write(webVersionContents)
					sw.Flush()
				End Using

			End If
		End If
	End Sub

End Class
