/*
 * Hosts one Communicator object over .NET Remoting on an HTTP channel, then runs a console loop
 * that manages it. Main registers the channel and marshals the object under the "REMOTING" URI. It
 * starts a one-second timer whose handler calls Sweep on the same object, prints the listening
 * URLs, and reads commands until Exit succeeds. The static comm field is shared by the command
 * loop and the timer thread, so it is assigned before the timer is enabled. The Max, Exit, Kill
 * and JavaDotNet commands are matched case-insensitively and forward to Communicator calls, with
 * Mid2 cutting out their parameters.
 */
using System;
using LansaTix.Remoting;
using System.Timers;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;

namespace CentralMain
{
    /// <summary>
    /// <para>VB.NET ver 8.0 Remoting リモートマネージャ MITRO-8 (のひな型)</para>
    /// <para>2020/01/12 Ver.1.0</para>
    /// </summary>
    public class CentralMain
    {

        /// <summary>
        /// Read both by the command loop and by TimerEvent, which runs on a thread-pool thread, so
        /// the two can touch the object at the same time.
        /// </summary>
        private static LansaTix.Remoting.Communicator comm;

        // 1秒間おきに起動するタイマー
        private static System.Timers.Timer SweepTimer;

        // 本来はconfigファイルだが，リモートに失敗するのでここへ
        // ポート番号が変わったら注意すること

        // リモート接続URI
        private const string CHANNELS_URI = "REMOTING";

        // ActiveMax = 0:単独実行以外はダメ，= 9:マルチスレッド以外はダメ
        private static int ActiveMax = 9; // ← 0 ~ 9 の整数値

        [STAThread]
        public static void Main()
        {
            // 本来はconfigファイルだが、リモートに失敗するのでここで書くと不思議とリモートが成功する
            // リモート接続ポート番号
            // ポート番号が変わったら注意すること

            string[] s = null;

            // リモート接続に失敗するので・・・
            try
            {
                var channel = new HttpChannel(8080);
                // Passing false registers the channel without asking for channel security.
                ChannelServices.RegisterChannel(channel, false);
                // These URLs are only printed below; the object itself becomes reachable through
                // the Marshal call that follows.
                s = channel.GetUrlsForUri(CHANNELS_URI);
            }
            catch (Exception e)
            {
                // If registration throws, s stays null and the URL listing below is skipped.
                System.Diagnostics.Debugger.Break();
            }

            // リモートサービスの開始、Communicatorのインスタンス生成、インスタンスの基底URIを取得を行い、表示する。
            // アセンブリ LansaTix.Remoting8Sample が必要
            comm = new Communicator();

            // ObjRef: Marshal したインスタンスの保持に使う
            var objRef = RemotingServices.Marshal(comm, CHANNELS_URI);

            // インスタンスの無効化判断のためのタイマー生成
            SweepTimer = new System.Timers.Timer();
            // タイマー間隔を1秒に指定
            SweepTimer.Interval = 1000.0d;
            // タイマーイベントハンドラ（サブルーチン）の指定
            SweepTimer.Elapsed += new ElapsedEventHandler(TimerEvent);
            // タイマー開始
            SweepTimer.Enabled = true;

            // 開始のメッセージを出す
            Console.WriteLine("◎ サーバが起動されました。(" + DateTime.Now.ToString("yyyy年MM月dd日HH時mm分ss秒") + ")");
            // s is null when channel setup failed.
            if (s != null && s.Length > 0)
            {
                // ブラウザ接続用URI
                for (int i = 0, loopTo = s.Length - 1; i <= loopTo; i++)
                {
                    Console.ForegroundColor = ConsoleColor.Green;
                    Console.Write(s[i]);
                    Console.ResetColor();
                    Console.WriteLine(" で待ち受けます。");
                }
            }

            // クライアントに通知されている識別番号の最大値 ActiveMax をセットする。
            comm.SetActiveMax(ActiveMax);

            while (true)
            {
                // With ActiveMax 0 there is a single session, so Kill needs no identifier or
                // accepts only 0.
                if (ActiveMax == 0)
                {
                    Console.WriteLine("\"Exit\" および \"Kill\" というコマンドがあります。");
                }
                else
                {
                    Console.WriteLine("\"Exit\" および \"Kill 識別番号\" というコマンドがあります。");
                }

                string inputLine = Console.ReadLine();
                // Requires a parameter after "max "; a bare "max" falls through to the
                // invalid-command message.
                if (inputLine.ToLower().StartsWith("max ") && !inputLine.ToLower().Trim().Equals("max"))
                {
                    // Mid2 is 1-based, so position 5 skips "max ": "max 7" gives "7".
                    var strValue = Mid2(inputLine, 5).Trim();
                    // Accepts only a single character from "0" to "9", so "10" or "-1" is rejected
                    // before int.Parse can fail.
                    if (strValue.Length == 1 && strValue.CompareTo("0") >= 0 && strValue.CompareTo("9") <= 0)
                    {
                        // 数値変換
                        var intValue = int.Parse(strValue);
                        // The maximum may only stay the same or rise. With ActiveMax 5, "max 7"
                        // sets it to 7 and "max 3" is refused.
                        if (intValue < ActiveMax)
                        {
                            Console.WriteLine("識別番号の最大値 " + ActiveMax.ToString() + " を下げることはできません。");
                        }
                        else
                        {
                            ActiveMax = intValue;
                            comm.SetActiveMax(ActiveMax);
                            Console.WriteLine("識別番号の最大値を " + ActiveMax.ToString() + " にしました。");
                        }
                    }
                    else
                    {
                        Console.WriteLine("タイプインされた Max コマンドのパラメタに誤りがあります。");
                    }
                }
                else if (inputLine.ToLower().Equals("exit"))
                {
                    // Exit leaves the loop only when no session is active; otherwise the loop
                    // keeps running.
                    int activeCount = comm.GetActiveCount();
                    if (activeCount == 0)
                    {
                        Console.WriteLine(inputLine + " コマンドを受け取りました。");
                        break;
                    }
                    else
                    {
                        Console.WriteLine("アクティブなセッションが " + activeCount.ToString() + " 個あるので Exit は有効に働きません。");
                    }
                }
                else if (ActiveMax == 0 && inputLine.ToLower().StartsWith("kill") && 
                    (Mid2(inputLine, 5).Trim().Equals(string.Empty) || Mid2(inputLine, 6).Trim().Equals("0")))
                {
                    // The condition above accepts "kill" and "kill 0". For "kill", Mid2(…, 5) is
                    // empty because position 5 is past its 4 characters. For "kill 0", Mid2(…, 6)
                    // yields "0".
                    if (comm.IsActive(0))
                    {
                        Console.WriteLine(inputLine + " コマンドを受け取りました。");
                        comm.DisposeInstance(0);
                    }
                    else
                    {
                        Console.WriteLine("Kill すべきアクティブなセッションはありません。");
                    }
                }
                else if (ActiveMax > 0 && inputLine.ToLower().StartsWith("kill ") && !inputLine.ToLower().Trim().Equals("kill"))
                {
                    // Position 6 skips "kill ": "kill 3" gives "3".
                    var strValue = Mid2(inputLine, 6).Trim();
                    if (strValue.Length == 1 && strValue.CompareTo("0") >= 0 && strValue.CompareTo("9") <= 0)
                    {
                        // 数値変換
                        var intValue = int.Parse(strValue);
                        // The identifier must not exceed the maximum now sent to the Communicator.
                        // With ActiveMax 9, every digit passes.
                        if (intValue <= ActiveMax)
                        {
                            if (comm.IsActive(intValue))
                            {
                                Console.WriteLine(inputLine + " コマンドを受け取りました。");
                                comm.DisposeInstance(intValue);
                            }
                            else
                            {
                                Console.WriteLine("指定の識別番号はアクティブでないので Kill できません。");
                            }
                        }
                        else
                        {
                            Console.WriteLine("Kill コマンドのパラメタは､ 識別番号の最大値 " + ActiveMax.ToString() + " 以下でなければなりません。");
                        }
                    }
                    else
                    {
                        Console.WriteLine("タイプインされた kill コマンドのパラメタに誤りがあります。");
                    }
                }
                else if (inputLine.ToLower().Equals("javadotnet"))
                {
                    Console.WriteLine(inputLine + " コマンドを受け取りました。");
                    // Only switches the setting on; no command here switches it off.
                    comm.SetJavaDotNet(true);
                }
                else
                {
                    Console.WriteLine("タイプインされたコマンドは、無効です。");
                }
            }
        }

        /// <summary>
        /// タイマーのイベントは、一定間隔おきに実行する
        /// </summary>
        /// <param name="eventSender"></param>
        /// <param name="eventArgs"></param>
        private static void TimerEvent(object eventSender, ElapsedEventArgs eventArgs)
        {
            // Fires every 1000 ms for as long as the process runs.
            comm.Sweep();
        }

        /// <summary>
        /// Mimics a 1-based Mid: a position past the end returns an empty string instead of
        /// throwing. Callers pass 5 or 6, so "kill" with position 5 yields "".
        /// </summary>
        internal static string Mid2(string pm_String, int pm_Pos)
        {
            if (pm_Pos > pm_String.Length)
            {
                return string.Empty;
            }

            return pm_String.Substring(pm_Pos - 1);
        }
    }
}
