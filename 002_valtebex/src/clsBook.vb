''' <summary>
''' 帳合い順処理クラス。
''' </summary>
Public Class clsBook
    ''' <summary>
    ''' Number of real pages. At zero or less, CalcPageOrder returns False and each builder returns
    ''' "".
    ''' </summary>
    Private mIntAllPageCount As Integer
    ''' <summary>
    ''' When True, each builder adds four more blank slots: one 0 before page 1 and three 0s after
    ''' the padded pages. The list grows by one extra group of four.
    ''' </summary>
    Private mBolCover As Boolean
    ''' <summary>
    ''' In CalcPageOrder, 0 selects NormalFunction, 1 NakatoziFunction and 2 HiratoziFunction. Any
    ''' other value leaves mStrPageBuffer as it was.
    ''' </summary>
    Private mIntCalcMode As Integer
    ''' <summary>
    ''' Expected as 0 or 1. It flips which member of each pair comes first in NakatoziFunction, or
    ''' which ordering of each group of four HiratoziFunction uses. NormalFunction ignores it.
    ''' </summary>
    Private mIntOpenMode As Integer
    ''' <summary>
    ''' Set by the four property setters only when a value actually changes. CalcPageOrder rebuilds
    ''' only when this is set or the buffer is empty.
    ''' </summary>
    Private mBolChangeFlg As Boolean
    ''' <summary>
    ''' Comma-separated page order from the last build, where 0 marks a blank slot. mArrPageBuffer
    ''' is its split, read two entries at a time by GetPageOrder.
    ''' </summary>
    Private mStrPageBuffer As String
    Private mArrPageBuffer() As String

    ''' <summary>
    ''' Pads the page list to a multiple of four, then pairs pages from the outside in, taking one
    ''' from the front and one from the back each step and swapping their order on alternate steps.
    ''' For example, 8 pages with no cover and OpenMode 0 give pairs 1,8 / 7,2 / 3,6 / 5,4, so the
    ''' result is "1,8,7,2,3,6,5,4".
    ''' </summary>
    Private Function NakatoziFunction() As String

        Dim mArrSplit() As String = Nothing
        Dim nCntMaxPage As Integer
        Dim nPageCt As Integer = 0
        Dim nCntPage1 As Integer = 0
        Dim nCntPage2 As Integer = 0
        Dim nCntPage3 As Integer
        Dim i As Integer = 0
        Dim strKekka1 As String = ""
        Dim strKekka2 As String = ""
        Dim intSheet As Integer = 0

        '全ページ数を代入。
        intSheet = mIntAllPageCount

        '全ページ数をチェック。
        If (intSheet <= 0) Then
            Return ""
        End If

        ' 帳で割り切るページ数をチェック。
        nCntPage3 = intSheet Mod 4

        If (mBolCover = True) Then
            If (nCntPage3 = 0) Then
                For nPageCt = 1 To intSheet
                    strKekka2 = strKekka2 & nPageCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
                ' With a cover and an exact multiple of four, 4 pages become "0,1,2,3,4,0,0,0" and
                ' the count becomes 8.
                strKekka2 = "0" & "," & strKekka2 & "," & "0,0,0"
                intSheet = intSheet + 4

            Else
                For nPageCt = 1 To intSheet
                    strKekka2 = strKekka2 & nPageCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
                For nPageCt = 1 To 4 - nCntPage3
                    strKekka2 = strKekka2 & "," & "0"
                Next

                strKekka2 = "0" & "," & strKekka2 & "," & "0,0,0"
                ' With a cover and 5 pages, the count is 5 + 3 padding + 4 cover slots = 12,
                ' matching "0,1,2,3,4,5,0,0,0,0,0,0".
                intSheet = intSheet + (4 - nCntPage3) + 4
            End If

        Else
            If (nCntPage3 = 0) Then
                For nPageCt = 1 To intSheet
                    strKekka2 = strKekka2 & nPageCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
            Else
                For nPageCt = 1 To intSheet
                    strKekka2 = strKekka2 & nPageCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
                For nPageCt = 1 To 4 - nCntPage3
                    strKekka2 = strKekka2 & "," & "0"
                Next

                intSheet = intSheet + (4 - nCntPage3)
            End If
        End If

        mArrSplit = Split(strKekka2, ",")
        ' intSheet is now a multiple of four, so halving is exact and gives the number of pairs.
        ' Each pair uses one entry from each end, so the two counters meet in the middle.
        nCntMaxPage = CInt(intSheet / 2)

        nCntPage2 = 1
        ' nCntPage2 walks forward from the first entry and nCntPage1 backward from the last. Both
        ' are 1-based, hence the -1 when indexing mArrSplit.
        nCntPage1 = intSheet

        ' 裏表帳の順に並べ換える
        For i = 1 To nCntMaxPage
            ' On odd steps OpenMode 0 puts the front entry first, and on even steps the back entry
            ' first. OpenMode 1 reverses both.
            If 0 <> i Mod 2 Then
                Select Case (mIntOpenMode)
                    Case 0
                        strKekka1 = strKekka1 & mArrSplit(nCntPage2 - 1) & "," & mArrSplit(nCntPage1 - 1) & ","
                    Case 1
                        strKekka1 = strKekka1 & mArrSplit(nCntPage1 - 1) & "," & mArrSplit(nCntPage2 - 1) & ","
                End Select
                nCntPage2 = nCntPage2 + 1
                nCntPage1 = nCntPage1 - 1
            Else
                Select Case (mIntOpenMode)
                    Case 0
                        strKekka1 = strKekka1 & mArrSplit(nCntPage1 - 1) & "," & mArrSplit(nCntPage2 - 1) & ","
                    Case 1
                        strKekka1 = strKekka1 & mArrSplit(nCntPage2 - 1) & "," & mArrSplit(nCntPage1 - 1) & ","
                End Select
                nCntPage2 = nCntPage2 + 1
                nCntPage1 = nCntPage1 - 1
            End If

        Next
        ' Drops the trailing comma. The result has exactly one entry per slot, so 8 pages give 8
        ' entries.
        strKekka1 = Left(strKekka1, Len(strKekka1) - 1)

        Return (strKekka1)

    End Function

    ''' <summary>
    ''' Pads the list the same way, then reorders each consecutive group of four a,b,c,d. OpenMode 0
    ''' gives a,d,c,b and OpenMode 1 gives d,a,b,c. For example, 8 pages with no cover and OpenMode
    ''' 0 give "1,4,3,2,5,8,7,6".
    ''' </summary>
    Private Function HiratoziFunction() As String

        Dim mArrSplit() As String
        Dim nCntPageMax As Integer
        Dim nCntPage3 As Integer = 0
        Dim nCt As Integer = 0
        Dim nIntI As Integer
        Dim strKekka As String = ""
        Dim strKekka2 As String = ""
        Dim sPageNum As Integer = 0 'チェックしたいPage配列の数字が格納される

        '全ページ数を代入
        sPageNum = mIntAllPageCount

        '全ページ数をチェック
        If (sPageNum <= 0) Then
            Return ""
        End If

        ' 帳で割り切るページ数をチェック
        nCntPage3 = sPageNum Mod 4

        If (mBolCover = True) Then
            If (nCntPage3 = 0) Then
                For nCt = 1 To sPageNum
                    strKekka2 = strKekka2 & nCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
                strKekka2 = "0" & "," & strKekka2 & "," & "0,0,0"
                sPageNum = sPageNum + 4
            Else
                For nCt = 1 To sPageNum
                    strKekka2 = strKekka2 & nCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
                For nCt = 1 To 4 - nCntPage3
                    strKekka2 = strKekka2 & "," & "0"
                Next

                strKekka2 = "0" & "," & strKekka2 & "," & "0,0,0"
                sPageNum = sPageNum + (4 - nCntPage3) + 4
            End If
        Else
            If (nCntPage3 = 0) Then
                For nCt = 1 To sPageNum
                    strKekka2 = strKekka2 & nCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
            Else
                For nCt = 1 To sPageNum
                    strKekka2 = strKekka2 & nCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
                For nCt = 1 To 4 - nCntPage3
                    strKekka2 = strKekka2 & "," & "0"
                Next

                sPageNum = sPageNum + (4 - nCntPage3)
            End If
        End If


        mArrSplit = Split(strKekka2, ",")
        nCntPageMax = sPageNum
        ' フル帳合い。
        For nIntI = 1 To nCntPageMax Step 4
            Select Case (mIntOpenMode)
                Case 0
                    strKekka = strKekka & mArrSplit(nIntI - 1) & ","
                    strKekka = strKekka & mArrSplit(nIntI + 2) & ","
                    strKekka = strKekka & mArrSplit(nIntI + 1) & ","
                    strKekka = strKekka & mArrSplit(nIntI) & ","
                Case 1
                    strKekka = strKekka & mArrSplit(nIntI + 2) & ","
                    strKekka = strKekka & mArrSplit(nIntI - 1) & ","
                    strKekka = strKekka & mArrSplit(nIntI) & ","
                    strKekka = strKekka & mArrSplit(nIntI + 1) & ","
            End Select
        Next

        strKekka = Left(strKekka, Len(strKekka) - 1)

        Return (strKekka)
    End Function

    ''' <summary>
    ''' PageNo is a 1-based pair number; pair k reads entries 2k-2 and 2k-1 of the cached array, so
    ''' PageNo 3 reads indexes 4 and 5. CalcPageOrder must have filled the buffer first. A 0 in
    ''' either output is a blank slot.
    ''' </summary>
    Public Function GetPageOrder(ByVal PageNo As Long, ByRef FirstPageNo As Long, ByRef SecondPageNo As Long) As Boolean
        Dim lngPos As Long
        lngPos = (PageNo * 2) - 2
        ' UBound is the last index, so a pair fits only when its first index is below it. With 8
        ' entries (UBound 7), PageNo 4 reads indexes 6 and 7, and PageNo 5 returns False with both
        ' outputs set to -1.
        If lngPos >= UBound(mArrPageBuffer) Then
            FirstPageNo = -1
            SecondPageNo = -1
            Return False
        Else
            FirstPageNo = CLng(mArrPageBuffer(lngPos))
            SecondPageNo = CLng(mArrPageBuffer(lngPos + 1))
            Return True
        End If


    End Function
    ''' <summary>
    ''' Builds on the first call, when the buffer is empty, and again after any setter changed a
    ''' value; otherwise it reuses the cached string and array. Returns False without touching the
    ''' cache when the page count is zero or less.
    ''' </summary>
    Public Function CalcPageOrder() As Boolean
        If mIntAllPageCount <= 0 Then
            Return False
        End If

        If mStrPageBuffer = "" Then
            Select Case mIntCalcMode
                Case 0
                    mStrPageBuffer = NormalFunction()
                Case 1
                    mStrPageBuffer = NakatoziFunction()
                Case 2
                    mStrPageBuffer = HiratoziFunction()
            End Select
            ' Clearing the flag makes later calls skip the rebuild until a setter changes
            ' something. The old array is replaced by a fresh split of the new string.
            mBolChangeFlg = False
            mArrPageBuffer = Nothing
            mArrPageBuffer = Split(mStrPageBuffer, ",")

        Else
            If mBolChangeFlg Then
                Select Case mIntCalcMode
                    Case 0
                        mStrPageBuffer = NormalFunction()
                    Case 1
                        mStrPageBuffer = NakatoziFunction()
                    Case 2
                        mStrPageBuffer = HiratoziFunction()
                End Select
                mBolChangeFlg = False
                mArrPageBuffer = Nothing
                mArrPageBuffer = Split(mStrPageBuffer, ",")
            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' Each setter compares before assigning, so setting the same value again keeps the cached
    ''' order and only a real change forces the next CalcPageOrder to rebuild.
    ''' </summary>
    Public WriteOnly Property CalcMode() As Integer
        Set(ByVal Value As Integer)
            If mIntCalcMode <> Value Then
                mIntCalcMode = Value
                mBolChangeFlg = True
            End If
        End Set
    End Property
    Public WriteOnly Property OpenMode() As Integer
        Set(ByVal Value As Integer)
            If mIntOpenMode <> Value Then
                mIntOpenMode = Value
                mBolChangeFlg = True
            End If
        End Set
    End Property
    Public WriteOnly Property AllPageCount() As Integer
        Set(ByVal Value As Integer)
            If mIntAllPageCount <> Value Then
                mIntAllPageCount = Value
                mBolChangeFlg = True
            End If
        End Set
    End Property
    Public WriteOnly Property Cover() As Boolean
        Set(ByVal Value As Boolean)
            If mBolCover <> Value Then
                mBolCover = Value
                mBolChangeFlg = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the padded list in reading order with no reordering, so 5 pages without a cover give
    ''' "1,2,3,4,5,0,0,0". OpenMode has no effect here.
    ''' </summary>
    Private Function NormalFunction() As String

        Dim mArrSplit() As String
        Dim nCntMaxPage As Integer
        Dim nCntPage3 As Integer = 0
        Dim nCt As Integer = 0
        Dim nIntI As Integer
        Dim strKekka As String = ""
        Dim strKekka2 As String = ""
        Dim sPageNum As Integer = 0 'チェックしたいPage配列の数字が格納される

        '全ページ数を代入
        sPageNum = mIntAllPageCount

        '全ページ数をチェック
        If (sPageNum <= 0) Then
            Return ""
        End If

        ' 帳で割り切るページ数をチェック
        nCntPage3 = sPageNum Mod 4

        If (mBolCover = True) Then
            If (nCntPage3 = 0) Then
                For nCt = 1 To sPageNum
                    strKekka2 = strKekka2 & nCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
                strKekka2 = "0" & "," & strKekka2 & "," & "0,0,0"
                sPageNum = sPageNum + 4
            Else
                For nCt = 1 To sPageNum
                    strKekka2 = strKekka2 & nCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
                For nCt = 1 To 4 - nCntPage3
                    strKekka2 = strKekka2 & "," & "0"
                Next

                strKekka2 = "0" & "," & strKekka2 & "," & "0,0,0"
                sPageNum = sPageNum + (4 - nCntPage3) + 4
            End If
        Else
            If (nCntPage3 = 0) Then
                For nCt = 1 To sPageNum
                    strKekka2 = strKekka2 & nCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
            Else
                For nCt = 1 To sPageNum
                    strKekka2 = strKekka2 & nCt & ","
                Next

                strKekka2 = Left(strKekka2, Len(strKekka2) - 1)
                For nCt = 1 To 4 - nCntPage3
                    strKekka2 = strKekka2 & "," & "0"
                Next

                sPageNum = sPageNum + (4 - nCntPage3)
            End If
        End If


        mArrSplit = Split(strKekka2, ",")
        nCntMaxPage = sPageNum
        ' sPageNum now equals the number of entries built above, so every slot, blanks included,
        ' is copied exactly once.
        For nIntI = 1 To nCntMaxPage
            strKekka = strKekka & mArrSplit(nIntI - 1) & ","
        Next
        strKekka = Left(strKekka, Len(strKekka) - 1)

        Return (strKekka)

    End Function

End Class
