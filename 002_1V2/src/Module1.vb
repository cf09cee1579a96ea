''' <summary>
''' Runs one handwriting recognition pass against HandWrite.dll from the console. The library must
''' be opened with a dictionary folder before recognition is called, and results are read one
''' candidate at a time after Recognition1 returns. The program opens the library on the current
''' directory and feeds it a three-point stroke. It then prints each candidate's character and
''' mismatch measure and closes the library.
''' </summary>
Module Module1
  '---- 座標情報 構造体 -----------
  Structure COORDINATE      '座標情報
    Dim PSTATUS As Short    '制御情報 0:プログラム終了 1:ペンダウン中 2:ペンアップ中 3:文字間
    Dim X As Short          'Ｘ座標
    Dim Y As Short          'Ｙ座標
  End Structure

  '手書き文字認識ライブラリのエクスポート部の定義
  Declare Function HandWrite_Library_Open Lib "HandWrite.dll" (ByVal nPath As String) As Integer    '文字認識ライブラリのオープン
  ''' <summary>
  ''' LPT1 carries the point array and TOT says how many leading entries of it form the character.
  ''' </summary>
  Declare Function HandWrite_Pattern_Recognition1 Lib "HandWrite.dll" (ByVal TOT As Integer, ByVal LPT1() As COORDINATE) As Integer   '文字認識の実行
  ''' <summary>
  ''' Reads candidate NUM of the last recognition, returning its code in KCD and its measure in PROB
  ''' through the ByRef arguments.
  ''' </summary>
  Declare Function HandWrite_Pattern_Recognition2 Lib "HandWrite.dll" (ByVal NUM As Integer, ByRef KCD As Integer, ByRef PROB As Double) As Integer   '認識結果の読み出し
  Declare Function HandWrite_Pattern_Entry Lib "HandWrite.dll" (ByVal TOT As Integer, ByVal LPT1() As COORDINATE, ByRef kanji As String) As Integer  '文字の辞書登録
  Declare Function HandWrite_Library_Close Lib "HandWrite.dll" () As Integer     '文字認識ライブラリのクロ－ズ

  '-----------------------------------
  Sub Main()
    Dim nRet As Integer, Lcd As String, TOT As Integer, NUM As Integer, KCD As Integer, PROB As Double, LC As Char
    Dim nRet2 As Integer
    ' Room for 3001 points, but only the first TOT entries are filled and used.
    Dim L(3000) As COORDINATE

    Dim MsgValue As Object
    Dim IntBuffer As Integer() 'Integer配列型の変数宣言
    IntBuffer = New Integer(2) {} 'Integer配列型配列の初期化
    '
    Console.WriteLine("-----ＶＢ 手書き文字認識 サンプル１ Version 2.0 の結果-------------")
    Console.WriteLine(" ")
    '
    Lcd = CurDir() & "\"            '辞書ファイルの配置場所 (1)--- ユーザーが変更してください。
    Console.WriteLine("   パス名＝" & Lcd)
    '
    nRet = HandWrite_Library_Open(Lcd)       ' フォルダＵＳＥＲの中のコードブック・ファイル２本を読み込む。
    If nRet < 0 Then      'Open エラー発生
      Exit Sub
    End If
    If nRet = 1 Then      'Open 成功
      MsgValue = "OPENに成功しました。" & "リターンコード＝" & CStr(nRet)
      Call MsgBox(MsgValue, vbInformation, "文字認識ライブラリのOPEN")
    Else     ' 認証キーの有効期限に問題あり
      MsgValue = "OPENに成功しました。" & "残り日数＝" & CStr(nRet) & "日"
      Call MsgBox(MsgValue, vbInformation, "文字認識ライブラリのOPEN")
    End If
    '
    ' 手書き文字認識ライブラリの実行  「ペン」で「一」を記入して認識させる処理
    TOT = 3     '座標点数
    ' Three points on y = 0 from x 0 to 10 trace one horizontal stroke, and status 3 on the last
    ' point ends the character.
    L(0).PSTATUS = 1 : L(0).X = 0 : L(0).Y = 0      'ペンダウン中
    L(1).PSTATUS = 2 : L(1).X = 5 : L(1).Y = 0
    L(2).PSTATUS = 3 : L(2).X = 10 : L(2).Y = 0
    nRet = HandWrite_Pattern_Recognition1(TOT, L)  '認識結果の候補数
    If nRet < 1 Then
      Exit Sub
    End If
    '
    Console.WriteLine(" ")
    Console.WriteLine("             認識文字   ミスマッチ測度")
    ' nRet is the candidate count, so with nRet = 3 indexes 0, 1 and 2 are read and printed as
    ' candidates 1 to 3.
    For NUM = 0 To nRet - 1
      '認識文字 の取り出し
      nRet2 = HandWrite_Pattern_Recognition2(NUM, KCD, PROB)
      ' Chr turns the returned integer code into the displayed character.
      LC = Chr(KCD)
      Console.WriteLine("   第" & Str(NUM + 1) & " 候補    " & LC & "         " & Str(PROB))
    Next NUM
    '
    Call MsgBox("OK  候補数 ＝ " & Str(nRet), vbInformation, "文字認識の実行")
    '
    nRet = HandWrite_Library_Close()       ' 終了処理
    '
  End Sub
  '
End Module
