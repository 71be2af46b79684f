' Stands in for the host text editor's API object (ProgId HidemaruApi.HidemaruApi.1), which
' valtebex's MainCls creates with CreateObject. Only the members valtebex calls. The renderer is
' a stand-in that draws nothing. The editor's text is the file named by the HOSTAPI_TEXT
' environment variable (none: an empty text).
<System.Runtime.InteropServices.ProgId("HidemaruApi.HidemaruApi.1")> _
Public Class HidemaruApi
    '印刷設定（設定された値を保持する）
    Public IniformDPIX As Integer
    Public IniformDPIY As Integer
    Public PrintWidth As Integer
    Public PrintHeight As Integer
    Public PrintMarginLeft As Integer
    Public PrintMarginRight As Integer
    Public PrintMarginTop As Integer
    Public PrintMarginBottom As Integer
    Public PrintFontName As String = ""
    Public PrintFontSize As Integer
    Public PrintFontCharSet As Integer = 128
    Public PrintLineNoFlag As Integer
    Public PrintFileNameFlag As Integer
    Public PrintPageNoFlag As Integer
    Public PrintWysiwygSymbol As Integer
    Public PrintWysiwyg As Integer
    Public PrintWysiwygLevel As Integer
    Public PrintSelectedAreaFlag As Integer
    Public PrintWysiwygLineFeed As Integer
    Public PrintColumn As Integer = 1
    Public PrintColumnInterval As Integer
    Public PrintOrikaeshi As Integer
    Public PrintTategaki As Integer
    Public PrintPage As Integer
    Public PrintRealPage As Integer
    Public PrintRealTotalPage As Integer
    Public IniformCustomPage As String = ""
    Public IniformFileName As String = ""

    Private mstrIniform As String = ""

    'エディタの値
    Public ReadOnly Property Version() As Integer
        Get
            Return 895
        End Get
    End Property

    Public ReadOnly Property HidemaruVersion() As Integer
        Get
            Return 895
        End Get
    End Property

    ''' <summary>1 = the editor can print vertical writing.</summary>
    Public ReadOnly Property Capability() As Integer
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property FontName() As String
        Get
            Return "ＭＳ ゴシック"
        End Get
    End Property

    ''' <summary>The editor's wrap column.</summary>
    Public ReadOnly Property Orikaeshi() As Integer
        Get
            Return 80
        End Get
    End Property

    'ロック（常に許可する）
    Public Function SetHidemaruWindow(ByVal hwnd As Object) As Integer
        Return 1
    End Function

    Public Function PrintLockHidemaru(ByVal flag As Integer) As Integer
        Return 1
    End Function

    ''' <summary>Reads the template file IniformFileName names; 0 when it is not there.</summary>
    Public Function IniformReload() As Integer
        If Not File.Exists(IniformFileName) Then
            mstrIniform = ""
            Return 0
        End If
        mstrIniform = File.ReadAllText(IniformFileName, Text.Encoding.GetEncoding(932))
        Return 1
    End Function

    ''' <summary>
    ''' Lines of the editor's text over lines per page (print height less the top and bottom
    ''' margins, one line per font size) times the columns; at least 1.
    ''' </summary>
    Public Function PrintCalcTotalPage(ByVal hdc As Object) As Integer
        Dim strFile As String = Environment.GetEnvironmentVariable("HOSTAPI_TEXT")
        Dim intLines As Integer = 0
        Dim intPerPage As Integer = 1
        If strFile <> "" AndAlso File.Exists(strFile) Then intLines = File.ReadAllLines(strFile).Length
        If PrintFontSize > 0 Then intPerPage = (PrintHeight - PrintMarginTop - PrintMarginBottom) \ PrintFontSize
        If intPerPage < 1 Then intPerPage = 1
        intPerPage = intPerPage * Math.Max(PrintColumn, 1)
        Return Math.Max(1, (intLines + intPerPage - 1) \ intPerPage)
    End Function

    '描画（何も描かない）
    Public Function PrintReformatText(ByVal hdc As Object, ByVal pageOrder As Integer) As Integer
        Return 1
    End Function

    Public Function PrintDraw(ByVal hdc As Object) As Integer
        Return 1
    End Function

    Public Function IniformDraw(ByVal hdc As Object) As Integer
        Return 1
    End Function

    ''' <summary>The host's print dialog; answers as its OK (IDOK = 1).</summary>
    Public Function PublisherDlg(ByVal hwnd As Object) As Integer
        Return 1
    End Function
End Class
