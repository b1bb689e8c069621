/*
 * Prints its text arguments to the console in colors chosen by /C: switches, then waits for input
 * unless /NW is given, and finally puts back the console's starting text attribute. Main gets the
 * standard output handle and saves the screen buffer info before touching any color, so both the
 * /? path and the normal exit can restore it. Arguments are handled strictly left to right, so a
 * color switch affects only the text arguments after it.
 */
using System;
using System.Runtime.InteropServices;

namespace LansaTix.Command
{
    class ColorPause
    {
        #region アンマネージドDLLのDLLImport
            /// <summary>
            /// Explicit offsets pin each field to a fixed byte position; the bool marshals as a
            /// 4-byte Win32 BOOL by default, so it fills bytes 0 to 3 and the repeat count starts
            /// at 4.
            /// </summary>
            [StructLayout(LayoutKind.Explicit)]
            public struct KeyEventRecord
            {
                [FieldOffset(0)] private bool bKeyDown;
                [FieldOffset(4)] private UInt16 wRepeatCount;
                [FieldOffset(6)] private UInt16 wVirtualKeyCode;
                [FieldOffset(8)] private UInt16 wVirtualScanCode;
                [FieldOffset(10)] private char UnicodeChar;
                [FieldOffset(12)] private uint dwControlKeyState;
            }
            public struct Coord // ConsoleCoordinates
            {
                public short x;
                public short y;
            }
            public struct SmallRect
            {
                short Left;
                short Top;
                short Right; 
                short Buttom;
            }
            /// <summary>
            /// Fields are laid out in declaration order so the out parameter is filled correctly;
            /// Main keeps only wAttributes, the attribute in force at startup.
            /// </summary>
            public struct ConsoleScreenBufferInfo // （コンソール スクリーン バッファー情報
            {
                public Coord dwSize;
                public Coord dwCursorPosition;
                public UInt16 wAttributes;
                public SmallRect srWindow;
                public Coord dwMaximumWindowSize;
            }
            /// <summary>
            /// Foreground bits sit in the low four bits and background bits in the next four, so a
            /// two-digit hex code splits by digit: 0x1E is 16 (blue background) plus 8+4+2 (intense
            /// red and green foreground).
            /// </summary>
            public const UInt16 FOREGROUND_BLUE		= 1;		// Text color contains blue.
            public const UInt16 FOREGROUND_GREEN	= 2;		// Text color contains green.
            public const UInt16 FOREGROUND_RED		= 4;		// Text color contains red.
            public const UInt16 FOREGROUND_INTENSITY= 8;		// Text color is intensified.
            public const UInt16 BACKGROUND_BLUE		= 16;		// Background color contains blue.
            public const UInt16 BACKGROUND_GREEN	= 32;		// Background color contains green.
            public const UInt16 BACKGROUND_RED		= 64;		// Background color contains red.
            public const UInt16 BACKGROUND_INTENSITY= 128;		// Background color is intensified.
            public const int STD_INPUT_HANDLE = -10;
            public const int STD_OUTPUT_HANDLE = -11;
            public static readonly IntPtr INVALID_HANDLE_VALUE = new IntPtr(-1);
            [DllImport("Kernel32.dll")]
            public static extern IntPtr GetStdHandle(int nStdHandle);
            [DllImport("Kernel32.dll")]
            public static extern bool SetConsoleTextAttribute(IntPtr hConsoleOutput, UInt16 wAttributes);
            [DllImport("kernel32.dll", CharSet = CharSet.Auto, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
            public static extern int GetConsoleScreenBufferInfo(IntPtr hConsoleOutput, out ConsoleScreenBufferInfo lpConsoleScreenBufferInfo);
            [DllImport("Kernel32.dll")]
            public static extern bool FlushConsoleInputBuffer(IntPtr hConsoleInput);
            [DllImport("Kernel32.dll")]
            public static extern int ReadConsoleInput(IntPtr hConsoleInput, ref KeyEventRecord lpBuffer, int nLength, ref int lpNumberOfEventsRead);
            [DllImport("Kernel32.dll")]
            public static extern bool ReadConsole(IntPtr hConsoleInput, string lpBuffer, int nNumberOfCharsToRead, ref int lpNumberOfCharsRead, IntPtr lpReserved);
        #endregion

        [STAThread]
        static void Main(string[] args)
        {
            bool no_wait = false;
            IntPtr hndl;
            hndl = GetStdHandle(ColorPause.STD_OUTPUT_HANDLE);
            // Stop before any color change when no output handle is available, so there is nothing
            // to restore.
            if (hndl.Equals(INVALID_HANDLE_VALUE))
            {
                Console.Error.WriteLine("出力ハンドルが取得できませんでした。");
                return;
            }
            ConsoleScreenBufferInfo buf;
            // The buffer info must be read before the loop, because later calls overwrite the
            // current attribute that this snapshot preserves.
            GetConsoleScreenBufferInfo(hndl,out buf);
            UInt16 u16;
            foreach (string str in args)
            {
                if (str.StartsWith("/C:"))
                {
                    // A bare "/C:" has length 3 and is skipped without any message.
                    if (3 < str.Length)
                    {
                        string color;
                        color = str.Substring(3);
                        try{
                            // The text is parsed as hex, so "/C:1E" gives 30. Bad digits throw
                            // FormatException and values above FFFF throw OverflowException; both
                            // are caught, the message is printed, and the previous color stays in
                            // effect for the remaining arguments.
                            u16 = Convert.ToUInt16(color, 16);
                            SetConsoleTextAttribute(hndl,u16);
                        }
                        catch (Exception ex)
                        {
                            Console.WriteLine("カラー引数が解釈できませんでした。(" + str + ")." + System.Environment.NewLine + ex.Message);
                        }
                    }
                }
                else if (str.Equals("/NW")) {no_wait = true;}
                else if (str.Equals("/?"))
                {
                    // Restore first so the help prints in the original colors; returning here also
                    // skips the wait.
                    SetConsoleTextAttribute(hndl,buf.wAttributes);
                    usage();
                    return;
                }
                else
                {
                    // An empty argument falls through to the else branch and prints a blank line;
                    // any other unrecognized switch starting with '/' is reported rather than
                    // printed.
                    if (str.Length > 0 && str[0] == '/')
                    {
                        Console.WriteLine("引数が正しくありません。(" + str + ")");
                    }
                    else
                    {
                        // Each text argument goes on its own line in whatever attribute was last
                        // set.
                        Console.WriteLine(str);
                    }
                }
            }

            if (!no_wait)
            {
                // Reads one character; with line-buffered console input this returns only after
                // Enter is pressed.
                System.Console.In.Read();
            }

            // Puts back the saved attribute so later output in the same console window is not left
            // colored.
            SetConsoleTextAttribute(hndl,buf.wAttributes);
        }

                #region Help
        /// <summary>
        /// Prints the syntax and the 16-entry table of hex digits that the /C: switch accepts.
        /// </summary>
        private static void usage()
        {
            System.Console.WriteLine("カラー表示可能なPauseコマンドです。");
            System.Console.WriteLine("文字列を表示後、Enterキー入力を待ちます。");
            System.Console.WriteLine("  ColorPause [/NW] [/C:XX] \"メッセージ\"");
            System.Console.WriteLine("  /NW ノーウェイト。キー入力を待ちません。");
            System.Console.WriteLine("  /C:XX XXはカラーコード。1文字目は背景色、2文字目は前景色です。");
            System.Console.WriteLine("     X: 0=黒");
            System.Console.WriteLine("        1=青");
            System.Console.WriteLine("        2=緑");
            System.Console.WriteLine("        3=水");
            System.Console.WriteLine("        4=赤");
            System.Console.WriteLine("        5=紫");
            System.Console.WriteLine("        6=黄");
            System.Console.WriteLine("        7=白");
            System.Console.WriteLine("        8=黒");
            System.Console.WriteLine("        9=明るい青");
            System.Console.WriteLine("        A=明るい緑");
            System.Console.WriteLine("        B=明るい水");
            System.Console.WriteLine("        C=明るい赤");
            System.Console.WriteLine("        D=明るい紫");
            System.Console.WriteLine("        E=明るい黄");
            System.Console.WriteLine("        F=明るい白");
        }
        #endregion
    }
}
