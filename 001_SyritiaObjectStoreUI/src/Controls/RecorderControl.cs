using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Syritia.Components;
using System.IO;

namespace Syritia.ObjectStoreUI.Controls
{
	/// <summary>
	/// Support code to record (and save and load) via the Recorder Control.
	/// </summary>
	[Obsolete]
	public partial class RecorderControl : UserControl, IControlBarControl
	{
		#region Members
		/// <summary>
		/// The Recorder instance to control.
		/// </summary>
		private IRecorder recorder;

		/// <summary>
		/// The progress of the Play operation.
		/// </summary>
		private IProgress progress;
		#endregion

		#region Constructors
		/// <summary>
		/// Constructs this Recorder control (this is a view onto a recorder service).
		/// </summary>
		public RecorderControl()
		{
			InitializeComponent();
			backgroundWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorker_RunWorkerCompleted);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the recorder instance.
		/// </summary>
		[Browsable(false)]
		public IRecorder Recorder
		{
			get
			{
				return recorder;
			}
			set
			{
				// Cleanup old instance
				if (recorder != null)
				{
					// Handlers are detached from the old recorder before the field is replaced, so
					// it no longer drives this control. The buttons are reset to a
					// stopped-and-empty layout first.
					this.toolStripButtonStop.Enabled = false;
					this.toolStripButtonRecord.Enabled = true;
					this.toolStripButtonPlay.Enabled = false;
					this.toolStripButtonSave.Enabled = false;
					this.toolStripButtonLoad.Enabled = true;
					this.toolStripLabelStatus.Text = string.Empty;

					recorder.CommandExecuted -= new EventHandler<CommandEventArgs>(recorder_CommandExecuted);
					recorder.CommandExecuting -= new EventHandler<CommandCancelEventArgs>(recorder_CommandExecuting);

					IBindingList bindingList = recorder as IBindingList;
					if (bindingList != null)
						bindingList.ListChanged -= new ListChangedEventHandler(bindingList_ListChanged);

					INotifyPropertyChanged obj = recorder as INotifyPropertyChanged;
					if (obj != null)
						obj.PropertyChanged -= new PropertyChangedEventHandler(obj_PropertyChanged);
				}

				// Setup new instance
				recorder = value;

				// Runs after the assignment because it reads the field; with a null recorder the
				// list is simply emptied.
				InitializeListView();

				if (recorder != null)
				{
					// Record and Load are allowed only while Stopped; Play and Save additionally
					// need at least one recorded command. obj_PropertyChanged applies the same
					// rules and must stay in step with these.
					this.toolStripButtonStop.Enabled = (recorder.State != RecorderStates.Stopped);
					this.toolStripButtonRecord.Enabled = (recorder.State == RecorderStates.Stopped);
					this.toolStripButtonPlay.Enabled = (recorder.State == RecorderStates.Stopped && !recorder.IsEmpty);
					this.toolStripButtonSave.Enabled = (recorder.State == RecorderStates.Stopped && !recorder.IsEmpty);
					this.toolStripButtonLoad.Enabled = (recorder.State == RecorderStates.Stopped);
					this.toolStripLabelStatus.Text = recorder.State.ToString();

					recorder.CommandExecuted += new EventHandler<CommandEventArgs>(recorder_CommandExecuted);
					recorder.CommandExecuting += new EventHandler<CommandCancelEventArgs>(recorder_CommandExecuting);

					// Both notifications are optional; a recorder implementing neither interface
					// leaves the list and the buttons unrefreshed after this point.
					IBindingList bindingList = recorder as IBindingList;
					if (bindingList != null)
						bindingList.ListChanged += new ListChangedEventHandler(bindingList_ListChanged);

					INotifyPropertyChanged obj = recorder as INotifyPropertyChanged;
					if (obj != null)
						obj.PropertyChanged += new PropertyChangedEventHandler(obj_PropertyChanged);
				}
			}
		}
		#endregion

		#region IControlBarControl Members
		/// <summary>
		/// Initialize any context for this control.
		/// </summary>
		public void Initialize()
		{
			// GetService returns null when the control is not sited or the service is missing. A
			// null recorder is tolerated, and a null progress turns off progress reporting for
			// Play.
			this.Recorder = this.GetService(typeof(IRecorder)) as IRecorder;
			this.progress = this.GetService(typeof(IProgress)) as IProgress;
		}
		#endregion

		#region Methods
		/// <summary>
		/// Initialize the display of the current recorded commands.
		/// </summary>
		private void InitializeListView()
		{
			this.listViewCommands.Items.Clear();

			if (recorder != null)
			{
				foreach (ICommand command in recorder)
				{
					// The first column is left empty; it carries the check box that marks the
					// command currently running.
					string[] subitems = new string[] { string.Empty, command.CommandName, command.CommandDescription };
					ListViewItem item = new ListViewItem(subitems);

					this.listViewCommands.Items.Add(item);
				}
			}

			// Columns are auto-sized only when there is at least one row.
			if (listViewCommands.Items.Count > 0)
			{
				this.listViewCommands.Columns[0].AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
				this.listViewCommands.Columns[1].AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
				this.listViewCommands.Columns[2].AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
			}
		}
		#endregion

		#region Event handlers
		/// <summary>
		/// Called when the recorder's list of commands changes.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void bindingList_ListChanged(object sender, ListChangedEventArgs e)
		{
			IBindingList bindingList = sender as IBindingList;
			if (bindingList != null)
			{
				// Only Reset, ItemAdded and ItemDeleted are handled; any other change type leaves
				// the view as it is.
				if (e.ListChangedType == ListChangedType.Reset)
				{
					InitializeListView();
				}
				else if (e.ListChangedType == ListChangedType.ItemAdded)
				{
					ICommand command = bindingList[e.NewIndex] as ICommand;
					ListViewItem item = new ListViewItem(new string[] { string.Empty, command.CommandName, command.CommandDescription });

					// Inserting at NewIndex keeps each row at the same position as its command in
					// the recorder. The execute handlers rely on this when they map IndexOf to a
					// row.
					this.listViewCommands.Items.Insert(e.NewIndex, item);

					if (listViewCommands.Items.Count > 0)
					{
						this.listViewCommands.Columns[0].AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
						this.listViewCommands.Columns[1].AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
						this.listViewCommands.Columns[2].AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
					}
				}
				else if (e.ListChangedType == ListChangedType.ItemDeleted)
				{
					this.listViewCommands.Items.RemoveAt(e.NewIndex);
				}
			}
		}

		/// <summary>
		/// Called when the recorder's state changes.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void obj_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			// Play runs on the worker thread, so notifications can arrive off the UI thread.
			// Invoke blocks until the update has run there.
			if (this.InvokeRequired)
			{
				this.Invoke(
					new PropertyChangedEventHandler(obj_PropertyChanged),
					new object[] { sender, e });

				return;
			}

			this.toolStripButtonStop.Enabled = (recorder.State != RecorderStates.Stopped);
			this.toolStripButtonRecord.Enabled = (recorder.State == RecorderStates.Stopped);
			this.toolStripButtonPlay.Enabled = (recorder.State == RecorderStates.Stopped && !recorder.IsEmpty);
			this.toolStripButtonSave.Enabled = (recorder.State == RecorderStates.Stopped && !recorder.IsEmpty);
			this.toolStripButtonLoad.Enabled = (recorder.State == RecorderStates.Stopped);
			this.toolStripLabelStatus.Text = recorder.State.ToString();
		}

		/// <summary>
		/// Called when the recorder is executing a command.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void recorder_CommandExecuting(object sender, CommandCancelEventArgs e)
		{
			if (this.InvokeRequired)
			{
				this.Invoke(
					new EventHandler<CommandCancelEventArgs>(recorder_CommandExecuting),
					new object[] { sender, e });

				return;
			}

			// Checks the row of the command about to run. Because Invoke is synchronous, e.Cancel
			// set here is already on the args when control returns to the worker thread.
			IList list = recorder as IList;
			if (list != null)
			{
				int index = list.IndexOf(e.Command);
				if (index >= 0)
					listViewCommands.Items[index].Checked = true;
			}

			// A cancellation requested by Stop takes effect here, before the next command starts,
			// not in the middle of one.
			if (backgroundWorker.CancellationPending)
				e.Cancel = true;
		}

		/// <summary>
		/// Called when the recorder has executed a command.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void recorder_CommandExecuted(object sender, CommandEventArgs e)
		{
			if (this.InvokeRequired)
			{
				this.Invoke(
					new EventHandler<CommandEventArgs>(recorder_CommandExecuted),
					new object[] { sender, e });

				return;
			}

			IList list = recorder as IList;
			if (list != null)
			{
				int index = list.IndexOf(e.Command);
				if (index >= 0)
				{
					listViewCommands.Items[index].Checked = false;

					// Progress is reported only when a progress service exists, as set up in
					// toolStripButtonPlay_Click. For example, index 3 of 4 rows reports 75.
					if (backgroundWorker.WorkerReportsProgress)
						backgroundWorker.ReportProgress(100 * index / listViewCommands.Items.Count);
				}
			}
		}

		/// <summary>
		/// Called when the user requests recording to start.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void toolStripButtonRecord_Click(object sender, EventArgs e)
		{
			if (this.recorder != null)
				this.recorder.Start();
		}

		/// <summary>
		/// Called when the user wants to stop recording,
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void toolStripButtonStop_Click(object sender, EventArgs e)
		{
			if (recorder == null)
				return;

			if (recorder.State == RecorderStates.Recording)
			{
				this.recorder.Stop();
			}
			else if (recorder.State == RecorderStates.Playing)
			{
				// While playing, Stop only requests cancellation. The button is disabled so the
				// request is not repeated.
				this.backgroundWorker.CancelAsync();
				this.toolStripButtonStop.Enabled = false;
			}
		}

		/// <summary>
		/// Called when the user wants to save an recording.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void toolStripButtonSave_Click(object sender, EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;

			try
			{
				if (saveFileDialog.ShowDialog(this) == DialogResult.OK)
				{
					// The recording is written to a temporary name first; an existing file is
					// replaced only after Save succeeds. A failure is traced and shown to the user.
					string tempFileName = saveFileDialog.FileName + ".tmp";
					this.recorder.Save(tempFileName);

					if (File.Exists(saveFileDialog.FileName))
						File.Delete(saveFileDialog.FileName);

					File.Move(tempFileName, saveFileDialog.FileName);
				}
			}
			catch
			{
				Tracing.TraceError("Saving the recording {0} failed.", this.saveFileDialog.FileName);
				MessageBox.Show(this, string.Format("Saving the recording {0} failed.", this.saveFileDialog.FileName));
			}
			finally
			{
				this.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Called when the user wants to play an recording.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void toolStripButtonPlay_Click(object sender, EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;

			try
			{
				if (this.progress != null)
					progress.Begin("Play", 100);

				// Without a progress service, the worker is set not to report progress.
				backgroundWorker.WorkerSupportsCancellation = true;
				backgroundWorker.WorkerReportsProgress = (this.progress != null);
				// RunWorkerAsync throws if the worker is still busy; that exception lands in the
				// catch below and is only traced.
				backgroundWorker.RunWorkerAsync();
			}
			catch
			{
				if (this.progress!=null)
					progress.End();

				Tracing.TraceError("Playing failed.");
			}
			finally
			{
				this.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Called when the user wants to load an recording.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void toolStripButtonLoad_Click(object sender, EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;

			try
			{
				if (openFileDialog.ShowDialog(this) == DialogResult.OK)
					this.recorder.Load(openFileDialog.FileName);
			}
			catch
			{
				Tracing.TraceError("Loading the recording {0} failed.", this.openFileDialog.FileName);
			}
			finally
			{
				this.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Called when the user asks for a play operation via a background worker thread.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void backgroundWorker_DoWork(object sender, DoWorkEventArgs e)
		{
			// Runs on a thread-pool thread; the recorder events raised from here are marshalled to
			// the UI thread by the handlers above.
			this.recorder.Play();
		}

		/// <summary>
		/// Called when the play operation as a background worker has changed.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void backgroundWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			// BackgroundWorker raises this on the thread that started it, which here is the UI
			// thread.
			if (this.progress != null)
				this.progress.Progress(e.ProgressPercentage);
		}

		/// <summary>
		/// Called when the play operation as a background worker has finished.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void backgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			if (this.progress != null)
				this.progress.End();
		}
		#endregion
	}
}
