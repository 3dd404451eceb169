Imports System.Runtime.InteropServices
Imports System.Text

<DebuggerStepThrough()> _
Public Class claIniFile1_1
    Implements IDisposable

    ''' <summary>
    ''' Declared Ansi, so strings are marshalled as ANSI text; the API writes the value into the
    ''' StringBuilder buffer and returns the number of characters copied, not counting the
    ''' terminating null.
    ''' </summary>
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32.dll" _
                                   Alias "GetPrivateProfileStringA" _
                                  (          _
                                    ByVal lpApplicationName As String, _
                                    ByVal lpKeyName As String, _
                                    ByVal lpDefault As String, _
                                    ByVal lpReturnedString As StringBuilder, _
                                    ByVal nSize As Integer, _
                                    ByVal lpFileName As String _
                                  ) As Integer

    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32.dll" _
                                   Alias "WritePrivateProfileStringA" _
                              (       _
                                ByVal lpApplicationName As String, _
                                ByVal lpKeyName As String, _
                                ByVal lpString As String, _
                                ByVal lpFileName As String _
                              ) As Integer

    ''' <summary>
    ''' Binds the same WritePrivateProfileStringA entry point with Integer parameters so that
    ''' passing 0 sends null pointers for section, key and value. With all three null, the API
    ''' flushes its cached copy of the file to disk.
    ''' </summary>
    Private Declare Ansi Function FlushPrivateProfileString Lib "kernel32.dll" _
                                    Alias "WritePrivateProfileStringA" _
                               (         _
                                 ByVal lpApplicationName As Integer, _
                                 ByVal lpKeyName As Integer, _
                                 ByVal lpString As Integer, _
                                 ByVal lpFileName As String _
                                ) As Integer

    Private mvarFileName As String

    Public Sub New(ByVal fname As String)
        mvarFileName = fname
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return mvarFileName
        End Get
    End Property

    ''' <summary>
    ''' Default property, so an instance can be indexed as obj(section, key). Every typed property
    ''' below reads or writes through the same file.
    ''' </summary>
    Default Public Property IniString(ByVal section_name As String, ByVal key_name As String, Optional ByVal [default] As String = "") As String
        Get

            ' A value longer than 255 characters is cut short, because the API copies no more than
            ' the buffer capacity minus the null terminator.
            Dim strRES As StringBuilder = New StringBuilder(256)
            Dim lngR As Integer
            lngR = GetPrivateProfileString(section_name, key_name, [default], strRES, strRES.Capacity, mvarFileName)

            ' If the key is missing, the API copies the default itself and returns its length. A
            ' result of 0 means the stored value and the default are both empty, so the default is
            ' returned.
            If lngR > 0 Then
                Return Microsoft.VisualBasic.Left(strRES.ToString, lngR)
            Else
                Return [default]
            End If

        End Get
        Set(ByVal value As String)
            ' The API's return value is ignored, so a failed write goes unnoticed. A Nothing value
            ' reaches the API as a null pointer, which deletes the key.
            WritePrivateProfileString(section_name, key_name, value, mvarFileName)
        End Set
    End Property

    Public Property IniBool(ByVal section_name As String, ByVal key_name As String, Optional ByVal [default] As Boolean = False) As Boolean
        Get

            Dim s As String
            ' The Boolean default is implicitly converted to "True" or "False". A missing key
            ' therefore matches a case below and round-trips to the default. ToUpper makes the
            ' match case-insensitive.
            s = Me.IniString(section_name, key_name, [default]).ToUpper
            Select Case s
                Case "TRUE", "YES", "Y", "ANO", "A"
                    Return True
                Case "FALSE", "NO", "N", "NIE"
                    Return False
                Case Else
                    ' Any other text, including an empty value, yields the default.
                    Return [default]
            End Select

        End Get

        Set(ByVal value As Boolean)
            WritePrivateProfileString(section_name, key_name, IIf(value, "True", "False"), mvarFileName)
        End Set

    End Property

    Public Property IniNumeric(ByVal section_name As String, ByVal key_name As String, Optional ByVal [default] As Double = 0) As Double
        Get
            Try

                ' Formats 1.1 and takes its second character, which gives the current culture's
                ' decimal separator.
                Dim Bodka As String = Format(1.1, "0.0").Substring(1, 1)
                Dim Val As String = Me.IniString(section_name, key_name, [default])
                ' Spaces are stripped, and both comma and period become the local separator. So "1
                ' 234,5" becomes 1234.5, but "1.234,5" turns into two separators, is no longer
                ' numeric, and falls back to the default.
                If Not String.IsNullOrEmpty(Val) Then Val = Val.Replace(" ", "")
                If Not String.IsNullOrEmpty(Val) Then Val = Val.Replace(",", Bodka)
                If Not String.IsNullOrEmpty(Val) Then Val = Val.Replace(".", Bodka)

                If Not IsNumeric(Val) Then Val = [default].ToString

                Return CDbl(Val)

            Catch ex As Exception
                Return [default]
            End Try
        End Get

        Set(ByVal value As Double)
            ' The Double is converted to text using the current culture. The reader above accepts
            ' either separator.
            WritePrivateProfileString(section_name, key_name, value, mvarFileName)
        End Set
    End Property

    Public Property IniDateTime(ByVal section_name As String, ByVal key_name As String, Optional ByVal [default] As DateTime = Nothing) As DateTime
        Get

            ' An empty default makes a missing key give length 0, which leads to the default.
            Dim s As String = Me.IniString(section_name, key_name, "")

            ' Exactly 14 characters are required: year in positions 1–4, then two each for month,
            ' day, hour, minute and second. Non-digits or out-of-range parts throw, and nothing
            ' here catches that.
            If Len(s) = Len("yyyyMMddHHmmss") Then

                Return New DateTime(CInt(Mid(s, 1, 4)), _
                                    CInt(Mid(s, 5, 2)), _
                                    CInt(Mid(s, 7, 2)), _
                                    CInt(Mid(s, 9, 2)), _
                                    CInt(Mid(s, 11, 2)), _
                                    CInt(Mid(s, 13, 2)), 0)
            Else
                Return [default]
            End If

        End Get

        Set(ByVal value As DateTime)
            WritePrivateProfileString(section_name, key_name, Format(value, "yyyyMMddHHmmss"), mvarFileName)
        End Set
    End Property

    Public Sub Flush()
        ' With no file name there is nothing to flush.
        If mvarFileName <> "" Then
            FlushPrivateProfileString(0, 0, 0, mvarFileName)
        End If
    End Sub

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' The flush runs only on an explicit Dispose. The class has no finalizer, so disposing is
    ''' never False here.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.Flush()
            End If
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this object once it has been disposed.
        GC.SuppressFinalize(Me)
    End Sub

End Class
