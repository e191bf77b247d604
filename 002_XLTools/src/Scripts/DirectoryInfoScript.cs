/*
 * Runs a filtered file listing on a background worker and feeds progress and the final list to a
 * view. Run gets filter settings from the user, clears the shared ScriptResults, prepares the view
 * and hands the settings to the worker. DoWork walks the files FileSearch returns for the
 * directory, keeps those that pass DoesFileMatchFileFilters and reports a thinning sample of them.
 * On completion the list is stored in ScriptResults and given to the view, or else the error goes
 * to the view.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;

using XL.Tools.Data;
using XL.Tools.IO;

namespace XL.Tools.Scripts
{
    public class DirectoryInfoScript : ActionScript
    {
        /// <summary>
        /// CAPTURE and DROP name the true and false outcomes of the filter checks, so a true result
        /// keeps a file.
        /// </summary>
        internal const bool CAPTURE = true;
        internal const bool DROP = false;

        private IDirectoryInfoView myView;

        public DirectoryInfoScript(IDirectoryInfoView view)
        {
            myView = view;
        }

        public override void Run()
        {
            // While a run is in progress, a new request is ignored.
            if (IsScriptBusy)
            {
                return;
            }

            // -------------------------------------
            DirectoryPathData filters = UserDialog.GetDirectoryPathFromUser();
            // A null settings object ends the run before any shared result or view state is
            // changed.
            if (filters == null)
            {
                return;
            }

            // Clearing the previous results first means a failed run leaves
            // ScriptResults.DirectoryInfoScriptResults null rather than stale.
            ScriptResults.DirectoryInfoScriptResults = null;
            ScriptResults.DirectoryInfoDirectoryPath = filters.DirectoryPath;

            myView.InitializeView(filters.DirectoryPath);

            DispatchWorker(filters);
        }

        protected override void Process_DoWork(object sender, DoWorkEventArgs e)
        {
            // e.Argument is cast to DirectoryPathData, so the worker must be started with the
            // settings Run hands to DispatchWorker; the returned list becomes e.Result for
            // Process_WorkCompleted.
            e.Result = DoWork((BackgroundWorker)sender, (DirectoryPathData)e.Argument);
        }

        protected override void Process_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // UserState carries the FileInfo that DoWork reported; the percentage is always 0 and
            // is not used.
            myView.DisplayItem((FileInfo)e.UserState);
        }

        protected override void Process_WorkCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                // On error the results stay null from Run, and e.Result is not read.
                myView.ScriptFailed(e.Error);
                return;
            }

            List<FileInfo> results = (List<FileInfo>)e.Result;

            ScriptResults.DirectoryInfoScriptResults = results;

            myView.ScriptCompleted(results);
        }

        // -----------------------------------------------------------------------

        #region DoWork...

        internal static List<FileInfo> DoWork(BackgroundWorker worker, DirectoryPathData filters)
        {
            DirectoryInfo directory = new DirectoryInfo(filters.DirectoryPath);

            IEnumerable<FileInfo> files = FileSearch.GetFiles(directory);

            // -------------------------------------
            // The loop below throttles reporting..

            int count = 0;
            // count tracks captured files only, and reports counts toward the next report within
            // the current band.
            int reports = 0;

            List<FileInfo> results = new List<FileInfo>();

            foreach (FileInfo file in files)
            {
                bool capture = DoesFileMatchFileFilters(file, filters);

                if (capture == DROP)
                {
                    continue;
                }

                results.Add(file);

                count++;

                // Captured files 1 to 150 are each reported, 151 to 1500 every fifth, and beyond
                // 1500 every fifteenth; for example files 151 to 155 raise reports to 5 and only
                // file 155 is reported. Since 1350 is a multiple of 5, reports is back at 0 when
                // count passes 1500.
                if (count > 1500)
                {
                    reports++;

                    if (reports == 15)
                    {
                        // A null worker lets DoWork run synchronously with no progress reporting.
                        if (worker != null)
                        {
                            worker.ReportProgress(0, file);
                        }

                        reports = 0;
                    }
                }
                else if (count > 150)
                {
                    reports++;

                    if (reports == 5)
                    {
                        if (worker != null)
                        {
                            worker.ReportProgress(0, file);
                        }

                        reports = 0;
                    }
                }
                else
                {
                    if (worker != null)
                    {
                        worker.ReportProgress(0, file);
                    }
                }
            }

            return results;
        }

        internal static bool DoesFileMatchFileFilters(FileInfo file, DirectoryPathData filters)
        {
            // -------------------------------------
            // Exclude hidden or system files..?

            if (filters.ExcludeHiddenOrSystemFiles)
            {
                if ((file.Attributes & FileAttributes.Hidden) == FileAttributes.Hidden)
                {
                    return DROP;
                }

                if ((file.Attributes & FileAttributes.System) == FileAttributes.System)
                {
                    return DROP;
                }
            }

            // FileInfo.Extension is empty when the name has no extension, so such files are
            // dropped here.
            if (filters.ExcludeFilesWithoutExtensions)
            {
                if (file.Extension == string.Empty)
                {
                    return DROP;
                }
            }

            // -------------------------------------
            bool allowPartialMatch = filters.AllowPartialMatch;
            bool matchStartOfString = filters.MatchStartOfText;

            // Checks run as extension, name, then directory, and the first failing list drops the
            // file, while an empty list is skipped. Extension includes the leading dot, so with
            // exact matching a filter of "cs" fails against ".cs" while ".cs" passes.
            if (filters.FileExtensionFilters.Count > 0)
            {
                if (EvaluateFilters(
                    file.Extension,
                    filters.FileExtensionFilters,
                    allowPartialMatch,
                    matchStartOfString) == DROP)
                {
                    return DROP;
                }
            }

            if (filters.FileNameFilters.Count > 0)
            {
                bool result = EvaluateFilters(
                    file.Name,
                    filters.FileNameFilters,
                    filters.AllowPartialMatch,
                    filters.MatchStartOfText);

                if (result == DROP)
                {
                    return DROP;
                }
            }

            // DirectoryName is the full parent path, so exact matching compares against the whole
            // path, not just the folder name.
            if (filters.DirectoryNameFilters.Count > 0)
            {
                bool result = EvaluateFilters(
                    file.DirectoryName,
                    filters.DirectoryNameFilters,
                    filters.AllowPartialMatch,
                    filters.MatchStartOfText);

                if (result == DROP)
                {
                    return DROP;
                }
            }

            // ----------------------------------
            return CAPTURE;
        }

        internal static bool EvaluateFilters(string target, List<FileFilter> filters, bool allowPartialMatch, bool matchStartOfString)
        {
            /// NOTES:
            /// 
            /// 1.) Any excluded match interpretively exlcudes a file from the results regardless of the evaluation
            ///     of the inclusion filters.
            /// 
            /// 2.) If there are no exlcusion filters and no inclusion filters then all files are included in the
            ///     results.
            /// 
            /// 3.) If there are no exlcusion filters and at least one inclusion filter a <b>match on only one inclusion
            ///     filter</b> results in the file being included in the results.

            int inclusions = 0;
            bool inclusionMatch = false;

            // Disabled filters are skipped entirely, so an empty list or one whose filters are all
            // disabled passes.
            foreach (FileFilter filter in filters)
            {
                if (!filter.Enabled)
                {
                    continue;
                }

                if (filter.ExcludeOnMatch)
                {
                    // An exclusion match rejects at once, even if an earlier inclusion filter
                    // already matched.
                    if (IsMatch(target, filter.FilterText, allowPartialMatch, matchStartOfString))
                    {
                        return false;
                    }

                    continue;
                }

                inclusions++;

                if (IsMatch(target, filter.FilterText, allowPartialMatch, matchStartOfString))
                {
                    inclusionMatch = true;
                }
            }

            // Are there any inclusion filters that didn't match?
            if (inclusions > 0 && inclusionMatch == false)
            {
                // Reached only when at least one enabled inclusion filter exists and none matched
                // the target.
                return false;
            }

            return true;
        }

        internal static bool IsMatch(string target, string filter, bool allowPartialMatch, bool matchStartOfString)
        {
            StringComparison comparison = StringComparison.OrdinalIgnoreCase;
            bool result = false;

            // Comparisons ignore case ordinally. For target "Readme.txt", filter "me" matches
            // anywhere but not at the start, and "READ" matches anywhere and at the start but not
            // exactly. An empty filter text matches any target in both partial modes because
            // IndexOf returns 0 for it.
            if (allowPartialMatch && !matchStartOfString)
            {
                result = (target.IndexOf(filter, comparison) >= 0);
            }
            else if (allowPartialMatch && matchStartOfString == true)
            {
                result = (target.IndexOf(filter, comparison) == 0);
            }
            else if (!allowPartialMatch)
            {
                // With partial matching off, matchStartOfString has no effect and the whole target
                // must equal the filter.
                result = filter.Equals(target, comparison);
            }

            return result;
        }
        #endregion
    }
}
