/*
 * A remoted service that runs many client sessions side by side, each in a numbered slot held
 * across parallel arrays: the loaded assembly, the form instance, the class name, the user name
 * and a sweep countdown. UpDownBytes reads a formatter code and a request code from each incoming
 * buffer. A load request claims the first free slot, loads the named assembly and creates the
 * named form there; an unload request tears a slot down at once; any other code is passed to the
 * form in the given slot. DisposeInstance and the watchdog only schedule teardown, which the
 * one-second sweep timer carries out later. Registered ICommHandler objects are told of loads,
 * unloads, session creation and destruction, and errors.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace LansaTix.Remoting
{
	/// <summary>
	/// Byte codes used in the request and response streams. Within this file only REQUEST_Load,
	/// REQUEST_Unload, REQUEST_BeginPrgALcl, SERVER_ErrorResponse and BUFFER_InitialSize are read;
	/// any other request code goes to the session's form unchanged.
	/// </summary>
	internal class CommConstants
	{
		public CommConstants() : base()
		{
		}
		//リクエストコード
		internal const byte REQUEST_HookMethod_AnyReturn = 11;
		internal const byte REQUEST_HookMethod_Check = 12;
		internal const byte REQUEST_HookMethod_Short = 13;
		internal const byte REQUEST_HookMethod_Boolean = 14;
		internal const byte REQUEST_HookMethod_Object = 15;
		internal const byte REQUEST_HookMethod_InitVal = 16;
		internal const byte REQUEST_HookMethod_Integer = 17;
		internal const byte REQUEST_HookMethod_LastConst = 19;

		internal const byte  REQUEST_Load = 61;
		internal const byte  REQUEST_Unload = 62;
		internal const byte  REQUEST_FormLoad = 63;
		internal const byte  REQUEST_FormUnload = 64;
		internal const byte  REQUEST_BeginPrgALcl = 65;
		internal const byte  REQUEST_Command = 66;
		internal const byte  REQUEST_InitializeAll = 71;
		internal const byte  REQUEST_InitializePartially = 72;
		internal const byte  REQUEST_RecalcAll = 73;
		internal const byte  REQUEST_RecalcPartially = 74;

		//駆動リターンコード
		internal const byte  LOCALRESPONSE_MsgBox = 82;
		internal const byte  LOCALRESPONSE_MsgLibrary = 83;
		internal const byte  LOCALRESPONSE_invokeLocal = 84;
		internal const byte  LOCALRESPONSE_InitializeAll = 85;
		internal const byte  LOCALRESPONSE_InitializePartially = 86;
		internal const byte  SERVER_Response = 91;
		internal const byte  SERVER_ResponseAppend = 90;
		internal const byte  SERVER_ResponseIndicate = 89;
		internal const byte  SERVER_ResponseUpdate = 88;
		internal const byte  SERVER_MsgBox = 92;
		internal const byte  SERVER_MsgLibrary = 93;
		internal const byte  SERVER_invokeLocal = 94;
		internal const byte  SERVER_InitializeAll = 95;
		internal const byte  SERVER_InitializePartially = 96;

		internal const byte  SERVER_ErrorResponse = 99;

		/// <summary>
		/// Starting capacity of the stream that holds an error reply; a MemoryStream grows past it
		/// as needed.
		/// </summary>
		internal const int BUFFER_InitialSize = 1024;

	}

	public class Communicator: System.MarshalByRefObject
	{
		/// <summary>
		/// Slot arrays hold SessionNoMax + 1 entries, so session ids run from 0 to 9999 inclusive.
		/// </summary>
		private const int SessionNoMax = 9999;

		private System.Reflection.Assembly[] assembliesArray;
		internal WorkFrame.FormBase[] fBsArray;
		internal string[] ClassNamesArray;
		/// <summary>
		/// Per-slot teardown state: 0 is live; 3 or more counts down by one each sweep; 2 kills the
		/// form's thread; 1 frees the slot. Unload sets -1 after it has already cleared the slot.
		/// </summary>
		private int[] SweepCountsArray;
		internal string[] UserNameArray;
		private System.Timers.Timer SweepTimer;
		private System.Timers.Timer WatchAliveTimer;
		private int WatchAliveInterval;
		private bool RunOptionJavaDotNetFormatter;
		private int ActiveCount;
		/// <summary>
		/// Highest slot index a load may use, which is MaxSessions minus one: MaxSessions 50 allows
		/// slots 0 through 49.
		/// </summary>
		private int ActiveNoMax;
		private string ATimeStump;

		private List<ICommHandler> handlerList;

		private bool rejectMode;
		private bool autoKillMode;

		public Communicator() : base()
		{
			assembliesArray = new System.Reflection.Assembly[SessionNoMax + 1];
			fBsArray = new WorkFrame.FormBase[SessionNoMax + 1];
			ClassNamesArray = new string[SessionNoMax + 1];
			SweepCountsArray = new int[SessionNoMax + 1];
			UserNameArray = new string[SessionNoMax + 1];

			RunOptionJavaDotNetFormatter = false;
			ActiveCount = 0;
			ActiveNoMax = 0;
			ATimeStump = null;
			handlerList = new List<ICommHandler>();
			rejectMode = false;
			autoKillMode = true;

			for (int ii = 0; ii <= SessionNoMax; ii++)
			{
				assembliesArray[ii] = null;
				fBsArray[ii] = null;
				ClassNamesArray[ii] = string.Empty;
				SweepCountsArray[ii] = 0;
				UserNameArray[ii] = null;
			}

			ActiveCount = 0;
			// If the setting is missing or not numeric, the parse throws and the catch leaves one
			// usable slot (index 0). A value of 0 gives -1, so no load ever finds a slot.
			string wkVal = System.Configuration.ConfigurationManager.AppSettings["MaxSessions"];
			try {
				int temp = int.Parse(wkVal);
				ActiveNoMax = temp - 1;
			} catch (Exception ex) {
				ActiveNoMax = 0;
			}

			// System.Timers.Timer raises Elapsed on a thread-pool thread, so Sweep runs alongside
			// requests and takes the same lock on fBsArray that loading does.
			SweepTimer = new System.Timers.Timer(1000);
			SweepTimer.Elapsed += SweepTimerElapsed;
			SweepTimer.Start();

			//'生存監視タイマ間隔0(無効)
			string wkVal2 = System.Configuration.ConfigurationManager.AppSettings["WatchAliveInterval"];
			int tempWatch = -1;
			// The value is in minutes; a missing or non-numeric setting turns the watchdog off.
			if (int.TryParse(wkVal2,out tempWatch)){
				SetWatchAliveInterval(tempWatch);
			}else{
				SetWatchAliveInterval(0);
			}
		}

		/// <summary>
		/// A null lease makes the remoted object live forever instead of expiring while clients
		/// still hold proxies to it.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			return null;
		}


		/// <summary>
		/// Schedules teardown rather than doing it. A live slot (count 0) gets 5, so Sweep goes
		/// 5→4→3→2, kills the thread, then frees the slot on the fifth tick, about five seconds
		/// later. A negative count gets 10. A slot already counting down is left as it is.
		/// </summary>
		public void DisposeInstance(int pm_Id)
		{
			if (fBsArray[pm_Id] != null) {
				if (SweepCountsArray[pm_Id] == 0) {
					SweepCountsArray[pm_Id] = 5;
				} else if (SweepCountsArray[pm_Id] < 0) {
					SweepCountsArray[pm_Id] = 10;
				}
			}
		}

		/// <summary>
		/// Still true while the slot counts down toward teardown.
		/// </summary>
		public bool IsActive(int pm_Id)
		{
			return ! (fBsArray[pm_Id] == null);
		}

		public int GetActiveCount()
		{
			return ActiveCount;
		}

		public void SetActiveMax(int pm_ActiveNoMax)
		{
			// Values above the slot array size are clamped and reported to handlers with session
			// id -1.
			if ((pm_ActiveNoMax > SessionNoMax)) {
				ActiveNoMax = SessionNoMax;
				RaiseExceptionOccured(-1,"最大アクティブ数の指定が許容範囲を超えています。最大アクティブ数は {0} に設定されました。", SessionNoMax);
			} else {
				ActiveNoMax = pm_ActiveNoMax;
			}
		}

		/// <summary>
		/// Each tick visits every slot up to SessionNoMax, not only up to ActiveNoMax, so slots
		/// from a larger earlier limit are still swept.
		/// </summary>
		public void Sweep()
		{
			lock (fBsArray) {
				for (int i = 0; i <= SessionNoMax; i++) {
					if (SweepCountsArray[i] >= 3) {
						SweepCountsArray[i] -= 1;
					} else if (SweepCountsArray[i] == 2) {
						((WorkFrame.FormCentral)fBsArray[i]).KillThread();
						SweepCountsArray[i] = 1;
					} else if (SweepCountsArray[i] == 1) {
						fBsArray[i] = null;
						CallFormBaseDestroyed(i,ClassNamesArray[i]);
						ClassNamesArray[i] = string.Empty;
						UserNameArray[i] = null;
						// The slot's assembly reference is cleared before UnLoadAssembly runs, so
						// its search for other holders does not find this slot itself.
						string assemblyUnloaded = assembliesArray[i].GetName().Name;
						assembliesArray[i] = null;
						UnLoadAssembly(assemblyUnloaded);
						ActiveCount -= 1;
						SweepCountsArray[i] = 0;
					}
				}
			}
		}

		/// <summary>
		/// Request layout: a formatter code, a request code, then data that depends on the request.
		/// When the formatter code is 3, every field goes through WorkFrame.Serializer; otherwise
		/// BinaryReader's own encoding is used. Replies are written in the same format.
		/// </summary>
		public byte[] UpDownBytes(byte[] upBytes)
		{
			if (ATimeStump == null) {
				// Stores the local time of the first call, formatted as year/month/day
				// hours:minutes:seconds.
				ATimeStump = System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss");
			}

			System.IO.MemoryStream upStream = new System.IO.MemoryStream(upBytes);
			System.IO.BinaryReader upReader = new System.IO.BinaryReader(upStream);
			byte formatterCode = WorkFrame.Serializer.readByte(upReader);
			byte requestCode = 0;
			if (formatterCode == 3) {
				requestCode = (byte)WorkFrame.Serializer.readByte(upReader);
			} else {
				requestCode = (byte)upReader.ReadByte();
			}

			byte[] downBytes = null;
			bool usedFlag = false;
			int i = 0;

			#region "セッション要求"
			switch (requestCode) {
				//セッション要求
				case CommConstants.REQUEST_Load:
					string wkMsg = null;
					usedFlag = false;
					i = 0;
					if (rejectMode == true) {
						RaiseExceptionOccured(-1,"現在リジェクトモードなので、アプリケーションは起動できません。");
						wkMsg = "現在リジェクトモードなので、アプリケーションは起動できません。";

					} else {
						lock (fBsArray) {
							// The lock covers both the search and LoadFormBase, so two concurrent
							// loads cannot claim the same empty slot. If the loop ends without a
							// free slot, i is ActiveNoMax + 1 and is not touched below.
							for (i = 0; i <= ActiveNoMax; i++) {
								if (fBsArray[i] == null) {
									usedFlag = true;
									wkMsg = LoadFormBase(i, requestCode, upStream, upReader, formatterCode);
									if (wkMsg == null || wkMsg.Length == 0) {
										ActiveCount += 1;
									}
									break;
								}
							}
						}
						if (! usedFlag) {
							RaiseExceptionOccured(-1,"最大同時アクティブ数 \"{0}\" を超えることになるので､ これを起動することができません。", ActiveNoMax + 1);
							wkMsg = "最大同時アクティブ数 " + (ActiveNoMax + 1) + " を超えることになるので､ これを起動することができません。";
						}
					}
					if (usedFlag) {
						if (wkMsg == null || wkMsg.Length == 0) {
							// After a successful load the same stream, now past the fields that
							// loading read, is sent to the new form as REQUEST_BeginPrgALcl
							// together with its slot id.
							return ((WorkFrame.FormCentral)fBsArray[i]).request(CommConstants.REQUEST_BeginPrgALcl, upStream, i);
						}
					}
					// FormBaseの生成に失敗した場合
					MemoryStream downStream = new MemoryStream(CommConstants.BUFFER_InitialSize);
					BinaryWriter downWriter = new BinaryWriter(downStream);
					if (formatterCode == 3) {
						WorkFrame.Serializer.write(downWriter, CommConstants.SERVER_ErrorResponse);
						WorkFrame.Serializer.write(downWriter, "起動時のエラー: " + wkMsg);
					} else {
						downWriter.Write(CommConstants.SERVER_ErrorResponse);
						downWriter.Write("起動時のエラー: " + wkMsg);
					}
					// LoadFormBase may have stored an assembly or a form before failing, so the
					// claimed slot is reset and its assembly released.
					if (usedFlag) {
						ClassNamesArray[i] = string.Empty;
						UserNameArray[i] = null;
						fBsArray[i] = null;
						SweepCountsArray[i] = 0;
						if (assembliesArray[i] != null) {
							string assemblyUnloaded = assembliesArray[i].GetName().Name;
							assembliesArray[i] = null;
							UnLoadAssembly(assemblyUnloaded);
						}
					}
					downWriter.Close();
					return downStream.ToArray();

				//セッション終了断要求
				case CommConstants.REQUEST_Unload:
					int pProcNo;

					// For unload, the session id follows the request code.
					if (formatterCode == 3) {
						pProcNo = WorkFrame.Serializer.readInteger(upReader);
					} else {
						pProcNo = upReader.ReadInt32();
					}

					// A slot that is counting down but still has at least two ticks left is torn
					// down at once, just like a live one.
					if (SweepCountsArray[pProcNo] >= 3) {
						downBytes = ((WorkFrame.FormCentral)fBsArray[pProcNo]).request(requestCode, upStream);
						CallFormBaseDestroyed(pProcNo, ClassNamesArray[pProcNo]);
						ClassNamesArray[pProcNo] = string.Empty;
						UserNameArray[pProcNo] = null;
						fBsArray[pProcNo] = null;
						SweepCountsArray[pProcNo] = -1;
						string assemblyUnloaded2 = assembliesArray[pProcNo].GetName().Name;
						assembliesArray[pProcNo] = null;
						UnLoadAssembly(assemblyUnloaded2);
						ActiveCount -= 1;
						return downBytes;
					} else if (SweepCountsArray[pProcNo] >= 1 || fBsArray[pProcNo] == null) {
						return null;
					} else {
						downBytes = ((WorkFrame.FormCentral)fBsArray[pProcNo]).request(requestCode, upStream);
						CallFormBaseDestroyed(pProcNo, ClassNamesArray[pProcNo]);
						ClassNamesArray[pProcNo] = string.Empty;
						UserNameArray[pProcNo] = null;
						fBsArray[pProcNo] = null;
						SweepCountsArray[pProcNo] = -1;
						string assemblyUnloaded3 = assembliesArray[pProcNo].GetName().Name;
						assembliesArray[pProcNo] = null;
						UnLoadAssembly(assemblyUnloaded3);
						ActiveCount -= 1;
						return downBytes;
					}

				// Any other request code is followed by a session id and is sent to that form, but
				// only if the slot has a form and a count of 0 or less.
				default:
					if (formatterCode == 3) {
						i = WorkFrame.Serializer.readInteger(upReader);
					} else {
						i = upReader.ReadInt32();
					}

					if (SweepCountsArray[i] > 0 || fBsArray[i] == null) {
						return null;
					} else {
						downBytes = ((WorkFrame.FormCentral)fBsArray[i]).request(requestCode, upStream);
						return downBytes;

					}
			}
			#endregion
		}
		#region "新規"

		/// <summary>
		/// Returns an empty string on success and an error message on failure; UpDownBytes treats
		/// null and empty alike as success. The assembly name is read before the class name, and if
		/// reading fails the slot is left untouched.
		/// </summary>
		private string LoadFormBase(int pm_SessionId, byte pm_RequestCode, MemoryStream pm_upStream, BinaryReader pm_upReader, byte pm_formatterCode)
		{
			string functionRet = null;
			string AppD = null;
			string FoB = null;
			try {

				if (pm_formatterCode == 3) {
					AppD = WorkFrame.Serializer.readString(pm_upReader);
					FoB = WorkFrame.Serializer.readString(pm_upReader);
				} else {
					AppD = pm_upReader.ReadString();
					FoB = pm_upReader.ReadString();
				}

			} catch (Exception e) {
				CallExceptionOccured(pm_SessionId,e);
				functionRet = "セントラル側で検出した例外: " + e.GetBaseException().Message;
				return functionRet;

			}

			try {

				assembliesArray[pm_SessionId] = LoadAssembly(AppD);
				if ((assembliesArray[pm_SessionId] == null)) {
					RaiseExceptionOccured(pm_SessionId,"アセンブリ \"{0}\" をロードできませんでした。", AppD);
					functionRet = "アセンブリ \"" + AppD + "\" をロードできませんでした。";
					return functionRet;
				}

				Type formType = assembliesArray[pm_SessionId].GetType(FoB);
				// Only types that derive from WorkFrame.FormBase are created; for any other name
				// the slot stays null and the error below is returned.
				if (formType != null && typeof(WorkFrame.FormBase).IsAssignableFrom(formType)) {
					fBsArray[pm_SessionId] = (WorkFrame.FormBase)assembliesArray[pm_SessionId].CreateInstance(FoB);
				}

				if ((fBsArray[pm_SessionId] == null)) {
					RaiseExceptionOccured(pm_SessionId,"クラス \"{0}\" のインスタンスを作成できませんでした。", FoB);
					functionRet = "クラス \"" + FoB + "\" のインスタンスを作成できませんでした。";
					return functionRet;
				}
				((WorkFrame.FormSuper)fBsArray[pm_SessionId]).SessionId = pm_SessionId;
				SweepCountsArray[pm_SessionId] = 0;

				// VerifyAndInitialize reads further from the request stream; a non-empty result
				// rejects the load while the form is still in the slot, which the caller then
				// cleans up.
				string ret = ((WorkFrame.FormCentral)fBsArray[pm_SessionId]).VerifyAndInitialize(pm_upStream);

				if (ret != null && ret.Length != 0) {
					functionRet = ret;
					return functionRet;
				}
				ClassNamesArray[pm_SessionId] = FoB;
				UserNameArray[pm_SessionId] = GetCurrentUserName();
				((WorkFrame.FormCentral)fBsArray[pm_SessionId]).InformAssembly(assembliesArray[pm_SessionId]);//'アプリケーション

				CallFormBaseCreated(pm_SessionId,fBsArray[pm_SessionId]);


				functionRet = string.Empty;
				return functionRet;

			} catch (Exception e) {
				CallExceptionOccured(pm_SessionId,e);
				functionRet = e.GetBaseException().Message;
				return functionRet;
			}
		}

		#endregion
		/// <summary>
		/// Assemblies are shared between sessions: a loaded assembly in slots 0 to ActiveNoMax with
		/// the same simple name, compared without regard to case, is reused. Otherwise the assembly
		/// is loaded and handlers are told.
		/// </summary>
		private Assembly LoadAssembly(string pm_AssemblyName)
		{
			for (int i = 0; i <= ActiveNoMax; i++) {
				if ((assembliesArray[i] != null)) {
					if (string.CompareOrdinal(assembliesArray[i].GetName().Name.ToLower(), pm_AssemblyName.ToLower()) == 0) {
						return assembliesArray[i];
					}
				}
			}

			System.Reflection.Assembly returnAssembly = System.Reflection.Assembly.Load(pm_AssemblyName);
			CallAssemblyLoaded( returnAssembly);
			return returnAssembly;
		}

		/// <summary>
		/// Nothing is unloaded here; handlers are told only when no slot from 0 to ActiveNoMax
		/// still holds an assembly of that name. If two sessions share an assembly, the first
		/// teardown sends nothing and the second sends the notice.
		/// </summary>
		private void UnLoadAssembly(string pm_AssemblyName)
		{
			for (int i = 0; i <= ActiveNoMax; i++) {
				if ((assembliesArray[i] != null)) {
					if (string.CompareOrdinal(assembliesArray[i].GetName().Name.ToLower(), pm_AssemblyName.ToLower()) == 0) {
						return;
					}
				}
			}

			CallAssemblyUnloaded(pm_AssemblyName);
		}

		#region "Callback"

		/// <summary>
		/// Handlers are called in the order they were added, on the thread that raised the event.
		/// </summary>
		public void AddCallBackHandler(ICommHandler handler)
		{
			handlerList.Add(handler);
		}

		public void RemoveCallBackHandler(ICommHandler handler)
		{
			handlerList.Remove(handler);
		}

		private void CallAssemblyLoaded(Assembly loadedAssembly)
		{
			foreach (ICommHandler x in handlerList) {
				x.AssemblyLoaded(loadedAssembly.GetName().Name);
			}
		}

		private void CallAssemblyUnloaded(string unloadedAssemblyName)
		{
			foreach (ICommHandler x in handlerList) {
				x.AssemblyUnloaded(unloadedAssemblyName);
			}
		}

		private void CallFormBaseCreated(int sessionId,WorkFrame.FormBase fB)
		{
			foreach (ICommHandler x in handlerList) {
				x.FormBaseCreated(sessionId);
			}
		}

		private void CallFormBaseDestroyed(int sessionId, string fBName)
		{
			foreach (ICommHandler x in handlerList) {
				x.FormBaseDestroyed(sessionId,fBName);
			}
		}


		private void CallExceptionOccured(int sessionId,Exception ex)
		{
			foreach (ICommHandler x in handlerList) {
				x.ExceptionOccured(sessionId, ex);
			}
		}

		/// <summary>
		/// Formats the message with string.Format and sends it to handlers as a WorkFrameException;
		/// callers pass -1 when no slot is involved.
		/// </summary>
		private void RaiseExceptionOccured(int sessionId, string pm_message, params object [] pm_params)
		{
			string errorMessage = string.Format(pm_message,pm_params);
			CallExceptionOccured(sessionId,new WorkFrame.WorkFrameException(errorMessage));
		}
		#endregion

		/// <summary>
		/// Takes the name from the current thread's principal, or returns null when there is no
		/// principal or identity.
		/// </summary>
		public string GetCurrentUserName()
		{
			System.Security.Principal.IPrincipal pri = System.Threading.Thread.CurrentPrincipal;
			if ((pri == null)) {
				return null;
			} else {
				System.Security.Principal.IIdentity ide = pri.Identity;
				if ((ide == null)) {
					return null;
				} else {
					return ide.Name;
				}
			}
		}

		public bool IsRejectMode()
		{

			return rejectMode;
		}

		public void SetRejectMode(bool pm_mode)
		{

			rejectMode = pm_mode;
		}

		/// <summary>
		/// Applies the same scheduling as DisposeInstance to every occupied slot from 0 to
		/// ActiveNoMax.
		/// </summary>
		public void DisposeAllInstances()
		{
			int i = 0;
			for (i = 0; i <= ActiveNoMax; i++) {
				if ((fBsArray[i] != null)) {
					if (SweepCountsArray[i] == 0) {
						SweepCountsArray[i] = 5;
					} else if (SweepCountsArray[i] < 0) {
						SweepCountsArray[i] = 10;
					}
				}
			}
		}

		/// <summary>
		/// Reports the form's runtime type name rather than the stored ClassNamesArray entry.
		/// </summary>
		public string GetFormBaseClassName(int pm_sessionId)
		{
			if ((pm_sessionId >= 0) && (pm_sessionId < fBsArray.Length)) {
				WorkFrame.FormBase fB = fBsArray[pm_sessionId];
				if (fB != null) {
					return fB.GetType().FullName;
				}
			}
			return null;
		}

		public string GetUserName(int pm_sessionId)
		{
			if ((pm_sessionId >= 0) && (pm_sessionId < UserNameArray.Length)) {
				return UserNameArray[pm_sessionId];
			}
			return null;
		}

		public bool IsLocalFormBaseAlive(int pm_sessionId)
		{
			if ((pm_sessionId >= 0) && (pm_sessionId < fBsArray.Length)) {
				WorkFrame.FormBase fB = fBsArray[pm_sessionId];
				if (fB != null) {
					return ((WorkFrame.FormCentral)fBsArray[pm_sessionId]).IsLocalAlive();
				}
			}
			return false;
		}

		/// <summary>
		/// Collects only live sessions, those with a form and a count of exactly 0; slots counting
		/// down or marked negative are left out.
		/// </summary>
		public int[] GetAllSessionId()
		{
			List<int> alist = new List<int>(SessionNoMax + 1);
			int i = 0;
			do {
				if ((fBsArray[i] == null)) {
				} else if ((SweepCountsArray[i] == 0)) {
					alist.Add(i);
				}

				i += 1;
			} while (i < SessionNoMax);
			return alist.ToArray();
		}

		public string GetClientInfo(int pm_sessionId)
		{
			if ((pm_sessionId >= 0) && (pm_sessionId < fBsArray.Length)) {
				WorkFrame.FormBase fB = fBsArray[pm_sessionId];
				if (fB != null) {
					return ((WorkFrame.FormCentral)fB).ClientInfo;
				}
			}
			return null;
		}

		/// <summary>
		/// Schedules teardown for live slots whose form reports that its local side is no longer
		/// alive.
		/// </summary>
		public void DisposeRemainedInstances()
		{
			int i = 0;
			for (i = 0; i <= ActiveNoMax; i++) {
				WorkFrame.FormBase fB = fBsArray[i];
				if ((fB != null)) {
					if (SweepCountsArray[i] == 0) {
						if (!((WorkFrame.FormCentral)fB).IsLocalAlive()) {
							DisposeInstance(i);
						}
					}
				}
			}
		}

		private void SetWatchAliveInterval(int pm_interval)
		{
			// Valid values run from 0 to 1440 minutes. Values outside that range are reported, and
			// the previous setting is kept.
			if ((pm_interval < 0) || (pm_interval > 1440)) {
				RaiseExceptionOccured(-1,"生存監視タイマ間隔として指定された値が正しくありません。({0})", pm_interval);
			} else if ((pm_interval == 0)) {
				//'無効
				if ((WatchAliveTimer != null)) {
					if (WatchAliveTimer.Enabled) {
						WatchAliveTimer.Stop();
					}
				}
				WatchAliveInterval = pm_interval;
			} else {
				//'有効
				if (WatchAliveTimer == null) {
					// The timer is created the first time a positive interval is set, and later
					// calls reuse it.
					WatchAliveTimer = new System.Timers.Timer();
					WatchAliveTimer.Elapsed += WatchAliveTimerElapsed;
				}
				// The timer fires five minutes after the set interval: 10 minutes gives (10 + 5) ×
				// 60000 = 900000 ms.
				WatchAliveTimer.Interval = (pm_interval + 5) * 60000;
				WatchAliveTimer.Start();
				WatchAliveInterval = pm_interval;
			}
		}

		public int GetWatchAliveInterval()
		{
			return WatchAliveInterval;
		}

		private void SweepTimerElapsed(Object pm_sender,System.Timers.ElapsedEventArgs pm_args)
		{
			Sweep();
		}

		private void WatchAliveTimerElapsed(Object pm_sender,System.Timers.ElapsedEventArgs pm_args)
		{
			// When auto-kill is off, the watchdog still fires but disposes nothing.
			if (autoKillMode == true) {
				DisposeRemainedInstances();
			}
		}

		public bool IsAutoKillMode()
		{
			return autoKillMode;
		}

		public void SetAutoKillMode(bool pm_mode)
		{
			autoKillMode = pm_mode;
		}

		public int GetActiveMax()
		{
			return ActiveNoMax;
		}



	}

	/// <summary>
	/// Callback contract for observers added with AddCallBackHandler; all events go to every
	/// registered handler.
	/// </summary>
	public interface ICommHandler
	{
		void AssemblyLoaded(string loadedAssemblyName);
		void AssemblyUnloaded(string unloadedAssemblyName);
		void FormBaseCreated(int sessionId);
		void FormBaseDestroyed(int sessionId,string fBName);
		void ExceptionOccured(int sessionId,Exception ex);
	}

	/// <summary>
	/// Holds a session id, a form and a user name; only this assembly can set them, while anyone
	/// can read them.
	/// </summary>
	public class SessionContent
	{
		private int sessionId;
		private WorkFrame.FormBase sessionfB;
		private string sessionUser;

		internal SessionContent()
		{
		}
		internal void SetSessionId(int pm_sessionId)
		{
			sessionId = pm_sessionId;
		}
		public int GetSessionId()
		{
			return sessionId;
		}

		internal void SetFormBase(WorkFrame.FormBase pm_fB)
		{
			sessionfB = pm_fB ;
		}
		public WorkFrame.FormBase GetFormBase()
		{
			return sessionfB;
		}

		internal void SetSessionUser(string pm_user)
		{
			sessionUser = pm_user;
		}
		public string GetSessionUser()
		{
			return sessionUser;
		}


	}




}
