using System;
using System.Collections.Generic;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

namespace TestSupport
{
	/// <summary>
	/// Runs test bodies on one UI thread and answers the dialogs the programs open: message boxes
	/// are recorded and closed, file and folder dialogs take the next path of Files.
	/// </summary>
	public static class Ui
	{
		public static readonly List<string> Messages = new List<string>();
		public static readonly Queue<DialogResult> Answers = new Queue<DialogResult>();
		public static readonly Queue<string> Files = new Queue<string>();

		const BindingFlags Any = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;
		static Thread thread;
		static readonly AutoResetEvent ready = new AutoResetEvent(false);
		static Action work;
		static Exception failure;

		public static void Run(Action body)
		{
			lock (ready)
			{
				Messages.Clear(); Answers.Clear(); Files.Clear();
				work = body;
				if (thread == null)
				{
					thread = new Thread(Loop) { IsBackground = true };
					thread.SetApartmentState(ApartmentState.STA);
					thread.Start();
				}
				else
					lock (thread) Monitor.Pulse(thread);
				ready.WaitOne();
				Exception ex = failure;
				failure = null;
				if (ex != null)
					throw new Exception(ex.Message, ex);
			}
		}

		static void Loop()
		{
			var timer = new System.Windows.Forms.Timer { Interval = 50 };
			timer.Tick += (s, e) => AnswerDialogs();
			timer.Start();
			while (true)
			{
				try { work(); }
				catch (Exception ex) { failure = ex; }
				foreach (Form f in new List<Form>(OpenForms()))
					f.Dispose();
				lock (thread)
				{
					ready.Set();
					Monitor.Wait(thread);
				}
			}
		}

		static IEnumerable<Form> OpenForms()
		{
			var forms = new List<Form>();
			foreach (Form f in Application.OpenForms)
				forms.Add(f);
			return forms;
		}

		static void AnswerDialogs()
		{
			foreach (Form f in OpenForms())
			{
				if (f.GetType().Name == "MessageBoxForm")
				{
					Messages.Add((string)f.GetType().GetField("msgbox_text", Any).GetValue(f));
					f.DialogResult = Answers.Count > 0 ? Answers.Dequeue() : DialogResult.OK;
				}
				else if (f.GetType().Name == "DialogForm" && f.Visible)
				{
					object dialog = f.GetType().GetField("owner", Any).GetValue(f);
					if (Files.Count == 0)
						f.DialogResult = DialogResult.Cancel;
					else if (dialog is FolderBrowserDialog)
					{
						((FolderBrowserDialog)dialog).SelectedPath = Files.Dequeue();
						f.DialogResult = DialogResult.OK;
					}
					else
					{
						Find<ComboBox>(dialog, "fileNameComboBox").Text = Files.Dequeue();
						typeof(FileDialog).GetMethod("OnClickOpenSaveButton", Any).Invoke(dialog, new object[] { null, EventArgs.Empty });
					}
				}
			}
		}

		/// <summary>Pumps the UI thread until the condition holds.</summary>
		public static void WaitUntil(Func<bool> condition, int seconds = 60)
		{
			DateTime end = DateTime.Now.AddSeconds(seconds);
			while (!condition())
			{
				if (DateTime.Now > end)
					throw new TimeoutException("Waited " + seconds + " s in vain. Messages: " + string.Join(" | ", Messages));
				Application.DoEvents();
				Thread.Sleep(10);
			}
		}

		/// <summary>Waits for the next message box and returns its text.</summary>
		public static string NextMessage(int seconds = 60)
		{
			int count = Messages.Count;
			WaitUntil(() => Messages.Count > count, seconds);
			return Messages[count];
		}

		/// <summary>
		/// Runs a program's Main; drive acts on its first window of type T once that is open. False
		/// when Main has not returned after 40 s: the run is then ended from another thread, so the
		/// test fails instead of hanging.
		/// </summary>
		public static bool RunMain<T>(Action main, Action<T> drive) where T : Form
		{
			var timer = new System.Windows.Forms.Timer { Interval = 50 };
			timer.Tick += (s, e) =>
			{
				foreach (Form f in OpenForms())
					if (f is T)
					{
						timer.Dispose();
						drive((T)f);
						return;
					}
			};
			timer.Start();
			bool hung = false;
			using (new System.Threading.Timer(_ => { hung = true; Application.Exit(); }, null, 40000, Timeout.Infinite))
				main();
			return !hung;
		}

		/// <summary>A control or field of a form by its name, whatever its access.</summary>
		public static T Find<T>(object owner, string name)
		{
			for (Type t = owner.GetType(); t != null; t = t.BaseType)
			{
				FieldInfo f = t.GetField(name, Any) ?? t.GetField("_" + name, Any);
				if (f != null)
					return (T)f.GetValue(owner);
			}
			throw new MissingMemberException(owner.GetType().Name, name);
		}
	}
}
