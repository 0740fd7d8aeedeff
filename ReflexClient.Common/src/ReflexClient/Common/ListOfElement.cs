/*
 * A list of claElement that takes no duplicates: each Add first searches the list, by number id or
 * by code, and adds nothing when the element is already there. The searches scan the list in order
 * and stop at the first match.
 */
using System;
using System.Collections.Generic;


namespace ReflexClient.Common
{
    public partial class ListOfElement : List<claElement>
    {
        public void Add(int p_Id, string p_Libelle = "", bool p_Checked = false)
        {
            // A repeated id is skipped without error, so the first element's label and check state
            // stay.
            if (!Contains(p_Id))
            {
                base.Add(new claElement(p_Id, p_Libelle, p_Checked));
            }
        }

        public void Add(string p_Code, string p_Libelle = "", bool p_Checked = false)
        {
            // Codes are compared ignoring case, so "ab" and "AB" count as one element.
            if (!Contains(p_Code))
            {
                base.Add(new claElement(p_Code, p_Libelle, p_Checked));
            }
        }

        public bool Contains(int p_Id)
        {
            foreach (claElement l_Element in this)
            {
                if (l_Element.Id == p_Id) return true;
            }
            return false;
        }

        public bool Contains(string p_Code)
        {
            int lintIndex = default;
            bool lblnContains = false;

            for (lintIndex = 0; lintIndex < this.Count; lintIndex++)
            {
                // String.Compare with ignoreCase true compares in the current culture; a null code
                // matches only a null code.
                if (String.Compare(this[lintIndex].Code, p_Code, true) == 0)
                {
                    lblnContains = true;

                    if (lblnContains)
                    {
                        break;
                    }
                }
            }

            return lblnContains;
        }

        public bool Contains(string p_Code, string p_Libelle)
        {
            int lintIndex = default;
            bool lblnContains = false;

            for (lintIndex = 0; lintIndex < this.Count; lintIndex++)
            {
                // Code and label must both match, each ignoring case.
                if (String.Compare(this[lintIndex].Code, p_Code, true) == 0 && String.Compare(this[lintIndex].Libelle, p_Libelle, true) == 0)
                {
                    lblnContains = true;

                    if (lblnContains)
                    {
                        break;
                    }
                }
            }

            return lblnContains;
        }
    }
}
