/*
 * Asks the user for an assembly path and filters, then probes the assembly's members on a
 * background worker while streaming some of them to the view. On success it stores the sorted list
 * in ScriptResults, where AssemblyInfoExportScript reads it. The path is stored as soon as a run
 * starts, but the results only when a run completes without error.
 */
using System.Collections.Generic;
using System.ComponentModel;
using VBA.Excel;
using XL.Tools.Data;
using XL.Tools.IO;
using XL.Tools.Reflection;

namespace XL.Tools.Scripts {
    public class AssemblyInfoScript : ActionScript {
        public AssemblyInfoScript(IAssemblyInfoView view) { myView = view; }

        public override void Run() {
            if (IsScriptBusy) { return; }
            AssemblyPathData target = UserDialog.GetAssemblyPathFromUser();
            // A null target ends Run without changing the stored results or the view.
            if (target == null) { return; }

            // The old results are cleared first, so an export started during this run, or after
            // the run fails, finds no results and throws.
            ScriptResults.AssemblyInfoScriptResults = null;
            ScriptResults.AssemblyInfoAssemblyPath = target.AssemblyPath;

            myView.InitializeView(target.AssemblyPath);
            DispatchWorker(target);
        }

        protected override void Process_DoWork(object sender, DoWorkEventArgs e) {
            // The returned list becomes e.Result, which Process_WorkCompleted reads.
            e.Result = DoWork((BackgroundWorker)sender, (AssemblyPathData)e.Argument);
        }

        protected override void Process_ProgressChanged(object sender, ProgressChangedEventArgs e) {
            myView.DisplayItem((MemberInfoProbe)e.UserState);
        }

        protected override void Process_WorkCompleted(object sender, RunWorkerCompletedEventArgs e) {
            if (e.Error != null) { myView.ScriptFailed(e.Error); } 
            else {
                var results = (List<MemberInfoProbe>)e.Result;
                ScriptResults.AssemblyInfoScriptResults = results;
                myView.ScriptCompleted(results);
            }
        }

        /// <summary>
        /// Reports every member up to the 100th, then every 5th up to the 500th, then every 10th.
        /// For example, members 105 and 110 are reported, then 510, 520 and so on; a null worker
        /// skips reporting entirely.
        /// </summary>
        internal static List<MemberInfoProbe> DoWork(BackgroundWorker worker, AssemblyPathData target) {
            int progress = 0;
            int count = 0;
            List<MemberInfoProbe> list = new List<MemberInfoProbe>();
            using (AssemblyProbe probe = new AssemblyProbe(target.AssemblyPath)) {
                probe.BindingFlagsFilter = target.BindingFlagsFilter;
                probe.MemberTypesFilter = target.MemberTypesFilter;
                probe.NamespaceFilters = target.NamespaceFilter;
                foreach (var member in probe.GetMembersSorted()) {
                    list.Add(member);

                    count += 1;
                    if (count > 500) {
                        progress += 1;
                        if (progress == 10) {
                            if (worker != null) { worker.ReportProgress(0, member); }
                            progress = 0;
                        }
                    } else if (count > 100) {
                        progress += 1;
                        if (progress == 5) {
                            if (worker != null) { worker.ReportProgress(0, member); }
                            progress = 0;
                        }
                    } else if (worker != null) { worker.ReportProgress(0, member); }
                }
            }
            return list;
        }

        private IAssemblyInfoView myView;
    }
}
