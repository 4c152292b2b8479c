Namespace FileDialogs
    ''' <summary>
    ''' The wizard's file dialog, with the members of the Windows Forms OpenFileDialog it uses.
    ''' </summary>
    Friend Class OpenFileDialog
        Implements IDisposable

        ''' <summary>
        ''' Every property below reads or writes this wrapped dialog directly, so a value set once
        ''' stays in effect for each later ShowDialog until Dispose.
        ''' </summary>
        Private ReadOnly _dialog As New System.Windows.Forms.OpenFileDialog()

        Friend Property InitialDirectory As String
            Get
                Return _dialog.InitialDirectory
            End Get
            Set(value As String)
                _dialog.InitialDirectory = value
            End Set
        End Property

        Friend Property Filter As String
            Get
                Return _dialog.Filter
            End Get
            Set(value As String)
                _dialog.Filter = value
            End Set
        End Property

        Friend Property DefaultExt As String
            Get
                Return _dialog.DefaultExt
            End Get
            Set(value As String)
                _dialog.DefaultExt = value
            End Set
        End Property

        Friend Property Title As String
            Get
                Return _dialog.Title
            End Get
            Set(value As String)
                _dialog.Title = value
            End Set
        End Property

        ''' <summary>
        ''' With AddExtension true, DefaultExt is appended to a typed file name that has no
        ''' extension.
        ''' </summary>
        Friend Property AddExtension As Boolean
            Get
                Return _dialog.AddExtension
            End Get
            Set(value As Boolean)
                _dialog.AddExtension = value
            End Set
        End Property

        Friend Property CheckPathExists As Boolean
            Get
                Return _dialog.CheckPathExists
            End Get
            Set(value As Boolean)
                _dialog.CheckPathExists = value
            End Set
        End Property

        Friend Property Multiselect As Boolean
            Get
                Return _dialog.Multiselect
            End Get
            Set(value As Boolean)
                _dialog.Multiselect = value
            End Set
        End Property

        ''' <summary>
        ''' FileName and FileNames have no setters here; the dialog fills them when the user picks
        ''' files, and FileNames holds every pick when Multiselect is true.
        ''' </summary>
        Friend ReadOnly Property FileName As String
            Get
                Return _dialog.FileName
            End Get
        End Property

        Friend ReadOnly Property FileNames As String()
            Get
                Return _dialog.FileNames
            End Get
        End Property

        ''' <summary>
        ''' Shows the wrapped dialog modally with no owner window and returns its result, such as OK
        ''' or Cancel.
        ''' </summary>
        Friend Function ShowDialog() As DialogResult
            Return _dialog.ShowDialog()
        End Function

        ''' <summary>
        ''' Releases the wrapped Windows Forms dialog, the only resource this class holds.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _dialog.Dispose()
        End Sub
    End Class
End Namespace
