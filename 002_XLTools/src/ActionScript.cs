/*
 * Base class for scripts that run one job on a BackgroundWorker. The constructor wires the
 * worker's three events to virtual handlers. A subclass's Run checks its input and calls
 * DispatchWorker, and the subclass overrides the handlers to do the work, show progress and report
 * the outcome.
 */
using System;
using System.ComponentModel;

namespace XL.Tools {
    public abstract class ActionScript {
        protected ActionScript() {
            myWorker = new BackgroundWorker();
            myWorker.DoWork += new DoWorkEventHandler(Process_DoWork);
            myWorker.ProgressChanged += new ProgressChangedEventHandler(Process_ProgressChanged);
            myWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(Process_WorkCompleted);
            // Progress and cancellation are on by default; a subclass can change either through
            // the protected properties before it dispatches.
            myWorker.WorkerReportsProgress = true;
            myWorker.WorkerSupportsCancellation = true;
        }

        public abstract void Run();
        /// <summary>
        /// Cancel only requests cancellation, so it has effect only if a DoWork override checks the
        /// worker's CancellationPending.
        /// </summary>
        public void Cancel() { myWorker.CancelAsync(); }
        public bool IsScriptBusy { get { return myWorker.IsBusy; } }
        public bool ReportsProgress { get { return myWorker.WorkerReportsProgress; } }
        public bool SupportsCancellation { get { return myWorker.WorkerSupportsCancellation; } }
        protected bool AllowScriptToReportProgress { get { return myWorker.WorkerReportsProgress; } set { myWorker.WorkerReportsProgress = value; } }
        protected bool AllowScriptToSupportCancellation { get { return myWorker.WorkerSupportsCancellation; } set { myWorker.WorkerSupportsCancellation = value; } }
        protected void DispatchWorker(Object argument) { myWorker.RunWorkerAsync(argument); }

        protected virtual void Process_DoWork(object sender, DoWorkEventArgs e) { }
        protected virtual void Process_ProgressChanged(object sender, ProgressChangedEventArgs e) { }
        protected virtual void Process_WorkCompleted(object sender, RunWorkerCompletedEventArgs e) { }

        private BackgroundWorker myWorker;
    }
}
