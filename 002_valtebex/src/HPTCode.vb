' Holds the shared data model for a print template made of a Device section, up to 41 Body entries
' and up to 101 Box entries, together with the section and key strings used to name their
' settings. HIDEMARU_PRINT_TAMPLATE groups one HPT_DEVICE, one PM and the Body and Box arrays. Its
' Initialize must run before any array member is touched, because the VBFixedArray fields start as
' Nothing. HPTForm and the two buffers are module-level state shared by every caller in the
' project.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBRUN = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' All members are Public in a Module, so any code in the project reads and writes HPTForm and the
''' buffers directly, with no locking or ownership rule.
''' </summary>
Module HPTCode
    '************************************************************************************
    '* PROJECT         : Candy
    '* MODULE NAME     : MainModule
    '* MODULE ID       : C001
    '* CREATE DATE     : 2004.01.07
    '* COMMENT         : HPT 処理サブルーチン

    '* MODIFY HISTORY
    '*
    '************************************************************************************


    Public HPTForm As HIDEMARU_PRINT_TAMPLATE

    ''' <summary>
    ''' Used as an upper bound rather than a count, so BoxSection and parrHPTBuffer each get 101
    ''' slots, indices 0 to 100.
    ''' </summary>
    Public Const MAX_BOXCOUNT As Integer = 100
    ''' <summary>
    ''' Upper bound for BodySection, so ReDim gives 41 slots, indices 0 to 40.
    ''' </summary>
    Public Const MAX_BODYCOUNT As Integer = 40

    ''' <summary>
    ''' Section names for the template; these three constants are the only section strings declared
    ''' here.
    ''' </summary>
    Public Const HPT_SECTION_DEVICE As String = "Device"
    Public Const HPT_SECTION_BODY As String = "Body"
    Public Const HPT_SECTION_BOX As String = "Box"

    ''' <summary>
    ''' Key names that belong under the Device section; each constant's value is the exact text of
    ''' the key.
    ''' </summary>
    Public Const HPT_KEY_PRINTER As String = "Printer"
    Public Const HPT_KEY_PAPERSIZE As String = "PaperSize"
    Public Const HPT_KEY_PAPERBIN As String = "PaperBin"
    Public Const HPT_KEY_ORIENTATION As String = "Orientation"
    Public Const HPT_KEY_PRINTQUALITY As String = "PrintQuality"
    Public Const HPT_KEY_COLORMODE As String = "ColorMode"
    Public Const HPT_KEY_COMMENT As String = "Comment"
    Public Const HPT_KEY_PRINTQUALITYY As String = "PrintQualityY"
    ''' <summary>
    ''' The key text is "PageNoRelative" even though the constant name says REALPAGEFLG, so search
    ''' by the string value when tracing this setting.
    ''' </summary>
    Public Const HPT_KEY_REALPAGEFLG As String = "PageNoRelative"
    Public Const HPT_KEY_PAGEORDER As String = "PageOrder"

    Public Const HPT_KEY_REVERSPAGEORDER As String = "ReversePageOrder"
    Public Const HPT_KEY_DEVMODE As String = "DevMode"

    Public Const HPT_KEY_REVERSEMARGINEVENPAGE As String = "ReverseMarginEvenPage"

    Public Const HPT_KEY_TATEGAKI As String = "Tategaki"

    Public Const HPT_KEY_PRINTMODE As String = "PrintMode"
    Public Const HPT_KEY_OPENMODE As String = "OpenMode"

    Public Const HPT_KEY_COVER As String = "Cover"

    ''' <summary>
    ''' These keys are lower case, unlike the Device keys above.
    ''' </summary>
    Public Const HPT_KEY_PRINTSTYLE As String = "printstyle"
    Public Const HPT_KEY_PRINTSYMBOL As String = "printsymbol"
    Public Const HPT_KEY_PRINTLINENO As String = "printlineno"
    Public Const HPT_KEY_PRINTBACKCOLOR As String = "printbackcolor"
    Public Const HPT_KEY_PRINTFILENAME As String = "printfilename"
    Public Const HPT_KEY_PRINTPAGENO As String = "printpageno"

    Public Const HPT_KEY_LINEFEED As String = "LineFeed"
    Public Const HPT_KEY_COLUMN As String = "Column"
    Public Const HPT_KEY_COLUMNINTERVAL As String = "ColumnInterval"

    Public Const HPT_KEY_ORIKAESIMODE As String = "Orikaeshi"
    Public Const HPT_KEY_ORIKAESISPAN As String = "OrikaeshiSpec"

    ''' <summary>
    ''' Per-box geometry keys; the matching HPT_BOX fields X, Y, Cx and Cy are Double.
    ''' </summary>
    Public Const HPT_KEY_X As String = "x"
    Public Const HPT_KEY_Y As String = "y"
    Public Const HPT_KEY_CX As String = "cx"
    Public Const HPT_KEY_CY As String = "cy"
    Public Const HPT_KEY_ALIGN As String = "align"
    Public Const HPT_KEY_VALIGN As String = "valign"
    Public Const HPT_KEY_MULTILINE As String = "multiline"
    Public Const HPT_KEY_WORDBREAK As String = "wordbreak"
    Public Const HPT_KEY_TEXT As String = "text"
    Public Const HPT_KEY_FORMAT As String = "format"
    Public Const HPT_KEY_FONTNAME As String = "fontname"
    Public Const HPT_KEY_FONTSIZE As String = "fontsize"
    Public Const HPT_KEY_FONTCHARSET As String = "fontcharset"
    ''' <summary>
    ''' A single fontstyle key, while HPT_BOX keeps style as separate Boolean fields (FontBold,
    ''' FontItalic, FontUnderline, FontSuperbold, FontWhiteout).
    ''' </summary>
    Public Const HPT_KEY_FONTSTYLE As String = "fontstyle"
    Public Const HPT_KEY_BGMODE As String = "bgmode"
    Public Const HPT_KEY_BGCOLOR As String = "bgcolor"
    Public Const HPT_KEY_FRAMELINE As String = "frameline"
    Public Const HPT_KEY_FRAMECOLOR As String = "framecolor"
    ''' <summary>
    ''' The constant is named FONTCOLOR, but its key text is "textcolor", which matches
    ''' HPT_BOX.TextColor.
    ''' </summary>
    Public Const HPT_KEY_FONTCOLOR As String = "textcolor"

    Public Const HPT_KEY_FONTEX As String = "fontex"

    ''' <summary>
    ''' Sized by MAX_BOXCOUNT, so it holds 101 strings, indices 0 to 100.
    ''' </summary>
    Public parrHPTBuffer(MAX_BOXCOUNT) As String
    Public pstrOriginalBuffer As String

    Public Structure HPT_DEVICE
        Dim Printer As String
        Dim PaperSize As String
        Dim PaperBin As String
        Dim Orientation As Integer
        Dim PrintQuality As Integer
        Dim PrintQualityY As Integer
        Dim ColorMode As Integer
        Dim LineFeed As Integer
        Dim Comment As String

        ''' <summary>
        ''' VBFixedArray does not allocate storage in .NET, so DevMode stays Nothing until
        ''' Initialize runs.
        ''' </summary>
        <VBFixedArray(2000)> Public DevMode() As String

        Dim PrintPage As Integer
        Dim StartPage As Integer
        Dim EndPage As Integer
        Dim RealPageFlg As Boolean
        Dim RealTotalPage As Integer
        Dim OffsetPageIndex As Integer
        Dim PageOrder As Integer
        Dim ReversePageOrder As Boolean
        Dim ReverseMarginEvenPage As Boolean
        Dim PrintMode As Long
        Dim OpenMode As Long
        Dim Cover As Boolean
        ''' <summary>
        ''' Stored as Integer, so any handle placed here is limited to 32 bits.
        ''' </summary>
        Dim PrinterDC As Integer
        Dim IsColorPrint As Boolean     'V3.0

        ''' <summary>
        ''' Each measurement below comes in groups that differ only by suffix (MM, P, T, and _M for
        ''' the rotated paper), so a change to one usually needs the matching fields kept in step.
        ''' </summary>
        Dim LPX As Integer  '物理的に印刷できるピクセル数（横）
        Dim LPY As Integer  '物理的に印刷できるピクセル数（縦）

        Dim LPX_M As Integer  '物理的に印刷できるピクセル数（横）用紙回転
        Dim LPY_M As Integer  '物理的に印刷できるピクセル数（縦）用紙回転

        Dim PaperHeightMM As Integer
        Dim PaperWidthMM As Integer

        Dim PaperHeightP As Integer
        Dim PaperWidthP As Integer

        Dim PaperHeightP_M As Integer
        Dim PaperWidthP_M As Integer

        Dim PaperHeightT As Integer
        Dim PaperWidthT As Integer

        Dim MinMarginTopMM As Integer
        Dim MinMarginBottomMM As Integer
        Dim MinMarginLeftMM As Integer
        Dim MinMarginRightMM As Integer

        Dim MinMarginTopP As Integer
        Dim MinMarginBottomP As Integer
        Dim MinMarginLeftP As Integer
        Dim MinMarginRightP As Integer

        Dim MinMarginTopT As Integer
        Dim MinMarginBottomT As Integer
        Dim MinMarginLeftT As Integer
        Dim MinMarginRightT As Integer


        ''' <summary>
        ''' Allocates 2001 entries (0 through 2000). Because ReDim runs without Preserve, a second
        ''' call discards every stored DevMode string.
        ''' </summary>
        Public Sub Initialize()

            ReDim DevMode(2000)

        End Sub
    End Structure

    ''' <summary>
    ''' Copying this structure by value copies only the array references, so two copies share the
    ''' same Body and Box element storage.
    ''' </summary>
    Public Structure HIDEMARU_PRINT_TAMPLATE
        Dim DeviceSection As HPT_DEVICE
        Dim Paper As PM
        ''' <summary>
        ''' Both arrays are Nothing until Initialize is called, and any index access before that
        ''' throws.
        ''' </summary>
        <VBFixedArray(MAX_BODYCOUNT)> Public BodySection() As HPT_BODY
        <VBFixedArray(MAX_BOXCOUNT)> Public BoxSection() As HPT_BOX

        ''' <summary>
        ''' Allocates the device array first and then both section arrays. Like the device version,
        ''' calling it again wipes all existing Box and Body data.
        ''' </summary>
        Public Sub Initialize()

            DeviceSection.Initialize()

            ReDim BoxSection(MAX_BOXCOUNT)
            ReDim BodySection(MAX_BODYCOUNT)
        End Sub
    End Structure

    ''' <summary>
    ''' Body fields pair with the lowercase print* keys and with LineFeed, Column and Orikaeshi.
    ''' AttachFlg has no key constant in this module.
    ''' </summary>
    Public Structure HPT_BODY
        Dim X As Double
        Dim Y As Double
        Dim Cx As Double
        Dim Cy As Double
        Dim FontName As String
        Dim FontSize As Single
        Dim PrintStyle As Boolean
        Dim PrintBackColor As Boolean   'V3.0
        Dim PrintSymbol As Boolean
        Dim PrintLineno As Boolean
        Dim PrintFileName As Boolean
        Dim PrintPageNo As Boolean
        Dim LineFeed As Integer
        Dim Column As Integer
        Dim ColumnSpan As Integer
        Dim OrikaesiMode As Integer
        Dim OrikaesiSpan As Integer
        Dim AttachFlg As Boolean
        Dim Tategaki As Integer
    End Structure

    ''' <summary>
    ''' Colours are held as strings (BGColor, FrameColor, TextColor), so any numeric conversion
    ''' happens wherever these values are used.
    ''' </summary>
    Public Structure HPT_BOX
        Dim X As Double
        Dim Y As Double
        Dim Cx As Double
        Dim Cy As Double
        Dim Align As Integer
        Dim Valign As Integer
        Dim Multiline As Boolean
        Dim Wordbreak As Boolean
        Dim Text As String
        Dim Format As String
        Dim FontName As String
        Dim FontSize As Single
        Dim FontCharSet As Integer
        Dim FontBold As Boolean
        Dim FontItalic As Boolean
        Dim FontUnderline As Boolean
        Dim FontSuperbold As Boolean
        Dim FontWhiteout As Boolean
        Dim BGMode As Boolean
        Dim BGColor As String
        Dim FrameLine As Double
        Dim FrameColor As String
        Dim TextColor As String
        Dim FontEx As Boolean
    End Structure

    ''' <summary>
    ''' Paper and print options kept apart from HPT_DEVICE. Its margins are Single values in inches,
    ''' while HPT_DEVICE keeps margins as Integer fields.
    ''' </summary>
    Public Structure PM

        Dim PrinterName As String

        Dim PaperSize As Integer
        Dim PaperHeight As Integer '縦長
        Dim PaperWidth As Integer  '横幅
        Dim PaperHeightP As Integer '縦長ピクセル
        Dim PaperWidthP As Integer  '横幅ピクセル

        Dim Orientation As Integer '1:縦
        Dim Quality As Integer
        Dim BinType As Integer

        Dim LeftMargin As Single '左余白(inch)
        Dim RightMargin As Single '右余白(inch)
        Dim TopMargin As Single '上余白(inch)
        Dim BottomMargin As Single '下余白(inch)

        Dim FontName As String
        Dim FontSize As Single
        Dim FontCharSet As Integer

        Dim Copies As Integer

        Dim AreaFlg As Integer

        Dim StartPage As Integer '選択開始ページ
        Dim EndPage As Integer '選択終了ページ

        Dim PrintFileName As Integer
        Dim PrintPageNo As Integer
        Dim PrintLineno As Integer
        Dim WideLines As Integer

        Dim ColorMode As Boolean
        Dim ColorOpt As Boolean
        Dim FontStyle As Boolean

        Dim ColorLevel As Integer

        Dim PrintSymbolFlg As Boolean

        Dim ColorFlg As Boolean

        Dim Duplex As Integer '両面

        Dim Zoom As Integer

        Dim MinLeftMargin As Single '左余白(inch)
        Dim MinRightMargin As Single '右余白(inch)
        Dim MinTopMargin As Single '上余白(inch)
        Dim MinBottomMargin As Single '下余白(inch)

        Dim OutPutFileOpt As Integer
        Dim PFontName As String

    End Structure


    'ADD 2007/04/16 -------->
    '--------------------------------------------------
    '最大段組数
    '--------------------------------------------------
    Public Const COLS_MINSIZE As Short = 20 'Column最小幅
    ''' <summary>
    ''' Upper limit on the number of columns; COLS_MINSIZE above sets the smallest column width.
    ''' </summary>
    Public Const COLS_MAXCOLS As Short = 4  '最大段数 V4.0


    '<--------- ADD 2007/04/16

End Module
