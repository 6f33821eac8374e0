// Part of the stand-in for System.DirectoryServices (see DirectoryEntry.cs): searches the entries below a
// bound DirectoryEntry, the entry itself included, with an LDAP filter of &, |, ! and attribute=value terms
// (a * in the value matches any text), comparing without regard to case as Active Directory does.
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Text.RegularExpressions;

namespace System.DirectoryServices
{
    /// <summary>
    /// Walks the entries depth first, the root first and children in list order, and runs the
    /// recursive filter parser on each entry; a malformed filter, or text left after its last
    /// parenthesis, throws ArgumentException, and a term naming an attribute the entry lacks is
    /// false.
    /// </summary>
    public class DirectorySearcher : IDisposable
    {
        private readonly DirectoryEntry m_root;
        private readonly StringCollection m_colLoad = new StringCollection();

        public DirectorySearcher(DirectoryEntry searchRoot)
        {
            m_root = searchRoot;
            Filter = "(objectClass=*)";
        }

        public string Filter { get; set; }

        public void Dispose()
        {
        }

        public StringCollection PropertiesToLoad
        {
            get { return m_colLoad; }
        }

        // Binds the root first, so a wrong domain or account fails here.
        public SearchResultCollection FindAll()
        {
            m_root.bind();
            string strFilter = Filter.Trim();
            if (!strFilter.StartsWith("("))
                strFilter = "(" + strFilter + ")";
            List<SearchResult> lstFound = new List<SearchResult>();
            Stack<DirectoryEntry> stkEntries = new Stack<DirectoryEntry>();
            stkEntries.Push(m_root);
            while (stkEntries.Count > 0)
            {
                DirectoryEntry entry = stkEntries.Pop();
                int i = 0;
                bool blnMatch;
                try
                {
                    blnMatch = match(strFilter, ref i, entry.Properties);
                }
                catch (Exception ex) when (ex is IndexOutOfRangeException || ex is ArgumentOutOfRangeException)
                {
                    throw invalid();
                }
                if (i != strFilter.Length)
                    throw invalid();
                if (blnMatch)
                    lstFound.Add(new SearchResult(entry));
                for (int j = entry.ChildList.Count - 1; j >= 0; j--)
                    stkEntries.Push(entry.ChildList[j]);
            }
            return new SearchResultCollection(lstFound);
        }

        private ArgumentException invalid()
        {
            return new ArgumentException("The (" + Filter + ") search filter is invalid.");
        }

        private bool match(string strFilter, ref int i, PropertyCollection props)
        {
            if (strFilter[i++] != '(')
                throw invalid();
            bool blnResult;
            char chrOp = strFilter[i];
            if (chrOp == '&' || chrOp == '|')
            {
                i++;
                blnResult = chrOp == '&';
                while (strFilter[i] == '(')
                {
                    bool blnTerm = match(strFilter, ref i, props);
                    blnResult = chrOp == '&' ? blnResult && blnTerm : blnResult || blnTerm;
                }
            }
            else if (chrOp == '!')
            {
                i++;
                blnResult = !match(strFilter, ref i, props);
            }
            else
            {
                // Only equality terms are read: a >=, <= or ~= term, which LDAP filters allow, is
                // taken as equality on an attribute named with the extra sign, so it matches
                // nothing here.
                int intEnd = strFilter.IndexOf(')', i);
                string strTerm = strFilter.Substring(i, intEnd - i);
                int intEq = strTerm.IndexOf('=');
                string strPattern = "^" + Regex.Escape(strTerm.Substring(intEq + 1).Trim()).Replace("\\*", ".*") + "$";
                blnResult = props[strTerm.Substring(0, intEq).Trim()].Values.Exists(v => Regex.IsMatch(Convert.ToString(v), strPattern, RegexOptions.IgnoreCase));
                i = intEnd;
            }
            if (strFilter[i++] != ')')
                throw invalid();
            return blnResult;
        }
    }

    public class SearchResult
    {
        private readonly DirectoryEntry m_entry;

        internal SearchResult(DirectoryEntry entry)
        {
            m_entry = entry;
        }

        public DirectoryEntry GetDirectoryEntry()
        {
            return m_entry;
        }
    }

    public class SearchResultCollection : IEnumerable, IDisposable
    {
        private readonly List<SearchResult> m_lstResults;

        internal SearchResultCollection(List<SearchResult> lstResults)
        {
            m_lstResults = lstResults;
        }

        public IEnumerator GetEnumerator()
        {
            return m_lstResults.GetEnumerator();
        }

        public void Dispose()
        {
        }
    }
}
