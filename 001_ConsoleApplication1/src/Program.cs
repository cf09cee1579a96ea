/*
 * Opens a native handwriting library from the current directory, sends it one fixed four-point
 * stroke, and prints each recognition candidate with its mismatch value. The calls follow a set
 * order: open, one recognition call that returns the candidate count, one fetch per candidate
 * index, then close. Message boxes report the open result and the final candidate count.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.IO;
using System.Windows.Forms;

namespace ConsoleApplication1
{
    static class Program
    {
        // 手書きライブラリのオープン
        [DllImport("HandWrite.dll", CallingConvention = CallingConvention.Cdecl,
        EntryPoint = "HandWrite_Library_Open")]
        public extern static int HandWrite_Library_Open(string path);

        // パターン認識処理の実行
        [DllImport("HandWrite.dll", CallingConvention = CallingConvention.Cdecl,
        EntryPoint = "HandWrite_Pattern_Recognition1")]
        public extern static int HandWrite_Pattern_Recognition1(int tot, [In] COORDINATE[] pstrk);

        // 認識結果の処理
        [DllImport("HandWrite.dll", CallingConvention = CallingConvention.Cdecl,
        EntryPoint = "HandWrite_Pattern_Recognition2")]
        public extern static int HandWrite_Pattern_Recognition2(int num, ref int KCD, ref double PROB);

        // 手書きデータの登録
        [DllImport("HandWrite.dll", CallingConvention = CallingConvention.Cdecl,
        EntryPoint = "HandWrite_Pattern_Entry")]
        public extern static int HandWrite_Pattern_Entry(int tot, [In] COORDINATE[] pstrk, string kanji);

        // 手書きライブラリのクローズ
        [DllImport("HandWrite.dll", CallingConvention = CallingConvention.Cdecl,
        EntryPoint = "HandWrite_Library_Close")]
        private extern static int HandWrite_Library_Close();

        // 入力筆跡座標の構造体
        public struct COORDINATE {
            /// <summary>
            /// Field order is the layout the library reads, because a C# struct is marshalled
            /// sequentially by default, so reordering PSTATUS, X and Y changes what the library
            /// receives.
            /// </summary>
            public short PSTATUS;
            public short X;
            public short Y;
        };

        static void Main(string[] args)
        {
            // The whole array is marshalled on each call, and tot tells the library how many
            // leading entries are real points.
            COORDINATE[] pstrk = new COORDINATE[1000]; // 入力筆跡座標
            Console.WriteLine("-----Ｃ＃ 手書き文字認識 サンプル１ Version 1.0 の結果-------------");
            Console.WriteLine(" ");
            
            // カレントディレクトリの取得
            string current = Directory.GetCurrentDirectory(); 
            // A trailing separator is added so the library gets a directory path, for example
            // C:\work becomes C:\work\.
            current += @"\";
            // カレントディレクトリを表示する
            Console.WriteLine("   パス名＝{0}", current);
            
            // 手書きライブラリのオープン
            int ret; // リターンコード
            ret = HandWrite_Library_Open(current);
            // A negative code ends the program with no message. A code of 1 is reported as plain
            // success, and any other non-negative code, including 0, is shown as remaining days.
            if (ret < 0) {
                return;
            }
            else if (ret == 1) {
                // 手書きライブラリのメッセージ表示
                string sWrk1 = "OPENに成功しました。リターンコード ＝ " + ret.ToString();
                MessageBox.Show(sWrk1, "文字認識ライブラリのOPEN");
            }
            else 
            {
                string sWrk2 = "OPENに成功しました。残り日数 ＝ " + ret.ToString() + "日";
                MessageBox.Show(sWrk2, "文字認識ライブラリのOPEN");
            }

            // 手書き座標データ($35,$59,$74で筆記)
            int tot = 4; // 筆跡データ総数
            // The status runs 1 for the first point, 2 for the middle points and 3 for the last.
            pstrk[0].PSTATUS = 1;
            pstrk[0].X = 0;
            pstrk[0].Y = 12;
            pstrk[1].PSTATUS = 2;
            pstrk[1].X = 12;
            pstrk[1].Y = 0;
            pstrk[2].PSTATUS = 2;
            pstrk[2].X = 22;
            pstrk[2].Y = 10;
            pstrk[3].PSTATUS = 3;
            pstrk[3].X = 28;
            pstrk[3].Y = 16;

            // 手書きパターン認識の実行
            int num;    // 認識候補数
            // The stroke array holds 1000 slots but only the first tot entries are filled; tot
            // must match the points set above.
            num = HandWrite_Pattern_Recognition1(tot, pstrk);
            // A count below one ends the program before the header is printed.
            if (num < 1) {
                return;
            }

            // 手書きパターン認識結果
            int KCD = 0;        // 漢字コード
            double PROB = 0D;   // ミスマッチ測度
            byte[] kstr = new byte[2]; // 文字コード格納用文字配列
            string wstr = "";   // 文字列格納用文字列変数
            Console.WriteLine(" ");
            Console.WriteLine("             認識文字   ミスマッチ測度");
            Console.WriteLine(" ");
            string output_format = "F2"; // 出力書式
            
            // Candidates are fetched with zero-based indexes and shown numbered from one.
            for(int j = 0; j < num; j++) {
                HandWrite_Pattern_Recognition2(j, ref KCD, ref PROB);
                
                // 認識結果を出力する
                int nWrk = j + 1;
                 string sWrk3 = "   第 " + nWrk.ToString() + " 候補    ";
                // ビッグエンディアン形式
                kstr[0] = (byte)(KCD / 256);
                kstr[1] = (byte)(KCD % 256);
                // バイト配列から文字列に変換
                wstr = Encoding.GetEncoding("Shift_jis").GetString(kstr);
                // The F2 format keeps two decimals, for example 3.14159 prints as 3.14.
                string wstr1 = PROB.ToString(output_format);
                // 表示
                sWrk3 = sWrk3 + wstr + "         " + wstr1;
                Console.Write(sWrk3);
                Console.WriteLine(" ");
            }
            
            // 手書きパターン認識のメッセージ表示
            string sWrk4 = "OK  候補数 ＝ " + num.ToString();
            MessageBox.Show(sWrk4, "文字認識の実行");

            // 手書きライブラリのクローズ
            ret = HandWrite_Library_Close();
        }

    }
}
