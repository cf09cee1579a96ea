''' <summary>
''' Captures mouse handwriting on PictureBox1 as a flat array of points, each tagged as pen-down,
''' move or pen-up, and passes it to the HandWrite.dll recognizer. Up to seven candidate characters
''' and their scores are then listed in PictureBox2. Load opens the library and sends a built-in
''' two-stroke sample through the same drawing and recognition path. The mouse handlers append
''' points to pstrk, with pnt as the count. Result consumes the buffer and sets pnt back to 0 after
''' every recognition call, so the next left click starts on a cleared canvas. FormClosing closes
''' the library that Load opened.
''' </summary>
Public Class Form1

#Region "DLLインターフェース"

    ''' <summary>
    ''' Load passes the current directory with a trailing backslash as the path. A negative return
    ''' ends the application; other returns are shown to the user.
    ''' </summary>
    Public Declare Function HandWrite_Library_Open Lib "HandWrite.dll" ( _
            ByVal nPath As String) As Integer

    ''' <summary>
    ''' Recognizes the first pnt entries of the point array and returns the number of candidates,
    ''' which Result then reads one by one through HandWrite_Pattern_Recognition2.
    ''' </summary>
    Public Declare Function HandWrite_Pattern_Recognition1 Lib "HandWrite.dll" ( _
            ByVal pnt As Integer, _
            ByVal LPT1() As COORDINATE) As Integer

    ''' <summary>
    ''' NUM is a zero-based candidate index. The character code and its score come back through the
    ''' ByRef arguments.
    ''' </summary>
    Public Declare Function HandWrite_Pattern_Recognition2 Lib "HandWrite.dll" ( _
            ByVal NUM As Integer, _
            ByRef KCD As Integer, _
            ByRef PROB As Double) As Integer

    Public Declare Function HandWrite_Pattern_Entry Lib "HandWrite.dll" ( _
            ByVal TOT As Integer, _
            ByVal LPT1() As COORDINATE, _
            ByRef kanji As String) As Integer

    Public Declare Function HandWrite_Library_Close Lib "HandWrite.dll" () As Integer

#End Region

#Region "ユーザー定義型"
    ''' <summary>
    ''' Three Shorts per point, passed to the DLL as an array. PSTATUS is set to 1 at a stroke's
    ''' start, 2 for each move point and 3 at pen-up.
    ''' </summary>
    Public Structure COORDINATE
        Public PSTATUS As Short
        Public X As Short
        Public Y As Short
    End Structure
#End Region

#Region "変数・定数宣言"
    Dim hPath As String
    Dim rcode, KCD, i As Integer
    Dim PROB As Double
    ''' <summary>
    ''' Holds 5001 points (indexes 0 to 5000), shared across all strokes until Result or Button2
    ''' resets pnt.
    ''' </summary>
    Dim pstrk(5000) As COORDINATE

    Dim Fobj As New Font("MS UI Gothic", 12)
    Public bmp1, bmp2 As Object
    Public _Gobj1, _Gobj2 As Graphics

    Public ms_flg As Object = False
    Public pen As Object = New Pen(Color.Black, 1)
    Public pt As New Point
    ''' <summary>
    ''' pnt is both the stored point count and the next free index. pntsv is the index where the
    ''' current stroke began, so MouseUp can roll back a short stroke.
    ''' </summary>
    Public pnt As Integer = 0, pntsv As Integer = 0
    Public count As UInt16 = 0

#End Region

#Region "フォームロード"
    Private Sub Form1_Load(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles MyBase.Load

        hPath = CurDir() & "\"
        rcode = HandWrite_Library_Open(hPath)
        ' Any other non-negative code, including 0, is shown in the second message as a day count.
        If rcode < 0 Then Application.Exit() : Exit Sub

        If rcode = 1 Then
            MsgBox("OPENに成功しました。リターンコード＝" & rcode & vbCr & _
                    "パス名＝" & hPath, _
                    MsgBoxStyle.OkOnly, _
                    "文字認識ライブラリのOPEN")
        Else
            MsgBox("OPENに成功しました。残り日数＝" & rcode & "日" & vbCr & _
                    "パス名＝" & hPath, _
                    MsgBoxStyle.OkOnly, _
                    "文字認識ライブラリのOPEN")
        End If

        ' Makes the form visible inside Load, so the sample ink and its recognition result appear
        ' once Load finishes.
        Me.Show()

        Cre_Gobj1_ClsPic1()

        '練習用の筆跡データを作り.．筆跡データに対する
        '認識結果を表示
        pnt = 6
        ' Two strokes: (0,0)→(16,0)→(32,0), then (16,0)→(16,16)→(16,32). They are drawn shifted by
        ' (48,50), so the first stroke runs from (48,50) to (80,50).
        pstrk(0).PSTATUS = 1
        pstrk(0).X = 0
        pstrk(0).Y = 0
        pstrk(1).PSTATUS = 2
        pstrk(1).X = 16
        pstrk(1).Y = 0
        pstrk(2).PSTATUS = 3
        pstrk(2).X = 32
        pstrk(2).Y = 0
        pstrk(3).PSTATUS = 1
        pstrk(3).X = 16
        pstrk(3).Y = 0
        pstrk(4).PSTATUS = 2
        pstrk(4).X = 16
        pstrk(4).Y = 16
        pstrk(5).PSTATUS = 3
        pstrk(5).X = 16
        pstrk(5).Y = 32

        '1-.筆跡データの作成（「 | 」)
        Dim pt1 As New Point
        For i = 0 To pnt - 1
            pt1.X = pstrk(i).X + 48
            pt1.Y = pstrk(i).Y + 50
            ' At a pen-down point pt is moved onto pt1, so the DrawLine call draws nothing and no
            ' line joins the end of one stroke to the start of the next.
            If pstrk(i).PSTATUS = 1 Then '起筆点の場合
                pt.X = pt1.X
                pt.Y = pt1.Y
            End If
            _Gobj1.DrawLine(pen, pt, pt1)
            pt.X = pt1.X
            pt.Y = pt1.Y
        Next
        PictureBox1.Refresh()

        '2-.筆跡データに対する認識と表示
        Result()

    End Sub
#End Region

#Region "Pictureboxへの描画"

    '--------------------------------------------
    'マウスクリックに反応
    '--------------------------------------------

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.MouseEventArgs) _
                                 Handles PictureBox1.MouseDown
        '左クリックの時
        If e.Button = Windows.Forms.MouseButtons.Left Then
            '描画ポイントが０なら、クリア
            If pnt = 0 Then Cre_Gobj1_ClsPic1()
            ' Marks a drag in progress; MouseMove and MouseUp do nothing while it is False.
            ms_flg = True           'ms_flgをtrueにする
            pt.X = e.X              '描画ポイントを設定
            pt.Y = e.Y              '描画ポイントを設定
            pstrk(pnt).PSTATUS = 1  '筆跡データの先頭に筆頭をセット
            '筆跡データをセット
            pstrk(pnt).X = CShort(e.X)
            pstrk(pnt).Y = CShort(e.Y)
            pntsv = pnt             '起筆データの位置を記録
            pnt = pnt + 1           '点数をインクリメント
        End If
        '右クリックの時
        If e.Button = Windows.Forms.MouseButtons.Right Then Result()
    End Sub
    '--------------------------------------------
    'マウスを動かす時に反応
    '--------------------------------------------
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.MouseEventArgs) _
                                 Handles PictureBox1.MouseMove
        ' Repeat events at the same position add no duplicate points.
        If ms_flg = False Then Exit Sub         'ms_ftgがfalseなら終了
        If pt.X = e.X And pt.Y = e.Y Then Exit Sub '移動していなければ終了
        ' Once the buffer is full but for its last two places, moves add no point and draw no line;
        ' MouseUp's pen-up point and the next MouseDown's start point still fit.
        If pnt >= UBound(pstrk) - 1 Then Exit Sub

        'マウスカーソルに対応する直線を引く
        _Gobj1.DrawLine(pen, pt, New Point(e.X, e.Y))
        PictureBox1.Refresh()

        '筆跡データをセット
        pstrk(pnt).PSTATUS = 2
        pstrk(pnt).X = CShort(e.X)
        pstrk(pnt).Y = CShort(e.Y)

        pnt = pnt + 1   '点数をインクリメント
        pt.X = e.X      '新たなポイントを記録
        pt.Y = e.Y      '新たなポイントを記録

    End Sub
    '--------------------------------------------
    'マウスから指が離される時に反応
    '--------------------------------------------
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.MouseEventArgs) _
                                 Handles PictureBox1.MouseUp
        If ms_flg = False Then Exit Sub '描画状態でないならExit
        ms_flg = False                  'ドラッグフラグをリセット

        '起筆から放筆の点数が2以下（描画といえない場合）
        If (pnt - pntsv) < 3 Then
            '登録ポイントは, 起筆の位置にリセット
            pnt = pntsv
            Exit Sub
        End If
        ' Reached only if at least two move points followed the start. For example, with pntsv=10
        ' and two moves, pnt is 13, so 13-10=3 passes and the pen-up point goes to index 13. With
        ' fewer moves, the points are dropped, but the ink already drawn stays on the bitmap.
        pstrk(pnt).PSTATUS = 3  'ステータスは放筆にする
        pstrk(pnt).X = CShort(e.X)
        pstrk(pnt).Y = CShort(e.Y)
        pnt = pnt + 1           '点数をインクリメント

    End Sub
#End Region

#Region "キャンバスの作成"
    Private Sub Cre_Gobj1_ClsPic1()
        ' Each clear replaces the bitmap and the Graphics drawing into it. The previous Graphics
        ' is disposed before the new one is made.
        If _Gobj1 IsNot Nothing Then _Gobj1.Dispose()
        Dim map As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.Image = map
        _Gobj1 = Graphics.FromImage(PictureBox1.Image)
        PictureBox1.Refresh()
    End Sub
#End Region

#Region "認識処理"
    ''' <summary>
    ''' Does nothing when there are no points. Otherwise pnt is reset on both the failure path and
    ''' the success path, so the same ink is never recognized twice.
    ''' </summary>
    Private Sub Result()

        If pnt = 0 Then Exit Sub

        '認識を行う
        rcode = HandWrite_Pattern_Recognition1(pnt, pstrk)
        ' A count below 1 means no result to show; PictureBox2 keeps its previous contents.
        If rcode < 1 Then
            pnt = 0
            Exit Sub
        End If

        'キャンバス2をクリア
        ClsPic2()

        '認識結果の表示
        If rcode > 7 Then rcode = 7 '最大の認識結果を7とする
        ' rcode has been capped at 7, so at most seven rows are drawn, spaced 19 pixels apart from
        ' y=8. The seventh row (i=6) is at y=122.
        For i = 0 To rcode - 1
            '結果の取り出し
            Dim rtn As Integer = HandWrite_Pattern_Recognition2(i, KCD, PROB)
            ' The code returned by the DLL is turned into a character with Chr. The score is
            ' formatted with two decimals, for example 87.5 becomes "87.50".
            Dim strCHR As String = Chr(KCD)
            Dim strPR As String = Format(PROB, "##0.00")
            '結果文字の表示
            If i = 0 Then
                ' The first candidate is drawn in red and the others in white.
                _Gobj2.DrawString(strCHR, Fobj, Brushes.Red, 22, 8 + 19 * i)
                _Gobj2.DrawString(strPR, Fobj, Brushes.Red, 76, 8 + 19 * i)
            Else
                _Gobj2.DrawString(strCHR, Fobj, Brushes.White, 22, 8 + 19 * i)
                _Gobj2.DrawString(strPR, Fobj, Brushes.White, 76, 8 + 19 * i)
            End If
        Next
        PictureBox2.Refresh()
        ' _Gobj2 comes from ClsPic2 and lives only for one drawing pass; each caller disposes it
        ' after the Refresh.
        _Gobj2.Dispose()
        pnt = 0
    End Sub

    Private Sub ClsPic2()
        Dim map As New Bitmap(PictureBox2.Width, PictureBox2.Height)
        PictureBox2.Image = map
        _Gobj2 = Graphics.FromImage(PictureBox2.Image)

    End Sub
#End Region

#Region "ボタン操作"

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        '認識結果の表示
        Result()
        '認識ボタンを初めて押された場合に、ＭＳＧ表示
        If count = 0 Then
            MsgBox("右クリックでも結果を表示する事が出来ます。", MsgBoxStyle.Information, "結果の表示")
            ' After the first click count is 1, so the right-click hint is shown only once per
            ' run.
            count = count + 1
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        'Pictureboxのクリア
        Cre_Gobj1_ClsPic1()
        ClsPic2()
        PictureBox2.Refresh()
        _Gobj2.Dispose()
        ' Discards any buffered points, so the next left click starts a new canvas, as MouseDown
        ' does when pnt is 0.
        pnt = 0
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Help.ShowHelp(New Control, "HandWrite_dll仕様書.chm")
    End Sub

    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        ' A right click on the form or on PictureBox2 recognizes the ink in the same way as
        ' Button1.
        If e.Button = Windows.Forms.MouseButtons.Right Then Result()

    End Sub

    Private Sub PictureBox2_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then Result()
    End Sub

#End Region

#Region "フォーム Closeメソッド"

    ''' <summary>
    ''' Closes the library opened in Load; the return code is stored in rcode but not checked.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If Me.Disposing Then _Gobj1.Dispose()

        '文字認識のクローズ処理
        rcode = HandWrite_Library_Close()
    End Sub

#End Region


End Class
