/*
 * Holds one serializable filter rule: what to match on, the text to match, whether a match
 * excludes rather than includes, and whether the rule is active. The shorter constructors default
 * to an enabled path rule that includes on a match.
 */
using System;
namespace XL.Tools.IO {
    [Serializable]
    public class FileFilter {
        public FileFilter() : this(FilterBy.Path, string.Empty) { }
        public FileFilter(FilterBy filterBy, string filterText) : this(filterBy, filterText, false, true) { }

        public FileFilter(FilterBy filterBy, string filterText, bool exclusionary, bool enabled) { 
            FilterBy = filterBy; 
            this.FilterText = filterText;
            this.ExcludeOnMatch = exclusionary;
            this.Enabled = enabled;
        }

        public FilterBy FilterBy { get; set; }
        public string FilterText { 
            get { return myFilterText; } 
            // Null is stored as an empty string, so FilterText is never null.
            set { myFilterText = (value == null ? string.Empty : value); } 
        }
        public bool ExcludeOnMatch { get; set; }
        public bool Enabled { get; set; }
        private string myFilterText = string.Empty;
    }
}
