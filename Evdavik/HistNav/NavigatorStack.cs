using System;
using System.Collections.Generic;

namespace HistNav
{
    public class NavigatorStack
    {
        public delegate void ModifiedHandler(NavigatorStack sender, INavigateTarget newnode);
        public event ModifiedHandler BeforeModified;
        public event ModifiedHandler Modified;

        List<INavigateTarget> m_Items = new List<INavigateTarget>();
        int m_current = -1;
        protected bool m_navigating = false;
        
        /// <summary>
        /// Caps how many names the list methods return, not how many entries are kept.
        /// </summary>
        protected const int MaxListLength = 25;

        public NavigatorStack()
        {
            m_Items = new List<INavigateTarget>();
            m_current = -1;
        }

        protected void OnModified(INavigateTarget newnode)
        {
            if (Modified != null)
                Modified(this, newnode);
        }
        protected void OnBeforeModified(INavigateTarget newnode)
        {
            if (BeforeModified != null)
                BeforeModified(this, newnode);
        }

        /// <summary>
        /// Adds the specified object to the navigation list
        /// </summary>
        /// <param name="target">The object that can be navigated to</param>
        public void AddTarget(INavigateTarget target)
        {
            // While a navigation is in progress, additions are silently dropped.
            if (!this.m_navigating)
            {
                // discard forward navigation list
                if (m_current + 1 < m_Items.Count)
                    m_Items.RemoveRange(m_current + 1, m_Items.Count - (m_current + 1));

                int idx = m_Items.IndexOf(target);
                if (idx >= 0)
                {
                    m_Items.RemoveAt(idx);
                    // Removing an entry below the cursor shifts later items down by one, so the
                    // cursor follows. Example: items A,B,C with current 2 and B re-added: B is
                    // removed, current becomes 1 (C), then B is appended at index 2.
                    if (idx < m_current)
                        m_current--;
                }
                m_Items.Add(target);
                // navigate to the view 
                m_navigating = true;
                // Both navigation flags are set around this call so that an AddTarget issued from
                // a target's enter or leave callback is ignored and cannot reshape the list
                // mid-navigation.
                NavigateTo(m_Items.Count - 1);
                m_navigating = false;
            }
        }

        /// <summary>
        /// The currently selected item
        /// </summary>
        public INavigateTarget Current
        {
            get
            {
                if (m_current >= 0)
                    return m_Items[m_current];
                else
                    return null;
            }
        }

        public bool CanBackward
        {
            get
            {
                // Index 0 is the oldest entry, so going back needs current above zero.
                return m_current > 0;
            }
        }

        public bool CanForward
        {
            get
            {
                return m_current + 1 < m_Items.Count;
            }
        }

        /// <summary>
        /// Navigates to the specified index. Takes care of calling the events of the view before and
        /// after it is changing.
        /// </summary>
        /// <param name="newindex">The index to navigate to</param>
        /// <returns>False, of the navigation was aborted at any stage</returns>
        protected bool NavigateTo(int newindex)
        {
            // An out-of-range index returns false without calling any target or event.
            if (newindex >= 0 && newindex < m_Items.Count)
            {
                INavigateTarget oldtarget = this.Current;
                INavigateTarget newtarget = m_Items[newindex];

                // Every check runs before any callback, so a refusal from either side leaves the
                // index and all targets untouched.
                if (oldtarget != null)
                    if (!oldtarget.CanLeave()) return false;
                if (!newtarget.CanEnter()) return false;

                if (oldtarget != null)
                    oldtarget.BeforeLeave();
                newtarget.BeforeEnter();
                OnBeforeModified(newtarget);

                newtarget.NavigateTo();

                // The index changes only after newtarget.NavigateTo, so BeforeModified handlers
                // still see the old Current while Modified handlers see the new one.
                m_current = newindex;
                OnModified(newtarget);

                if (oldtarget != null)
                    oldtarget.AfterLeave();
                newtarget.AfterEnter();


                return true;
            }
            else
                return false;
        }
            
        /// <summary>
        /// Called if the user wants to navigate 1 item forward (+1) or backwards (-1) in the history 
        /// </summary>
        /// <param name="steps">The number of steps to move (use negative values to go back). 
        /// Call with 1 or -1 normally</param>
        /// <returns>False, if the navigation was aborted at any stage</returns>
        public bool Step(int steps)
        {
            // Steps may be larger than one; the sum must land inside the list, otherwise nothing
            // happens.
            if (m_current + steps < m_Items.Count && m_current + steps >= 0)
            {

                INavigateTarget target = m_Items[m_current + steps];
                // A target that reports itself invalid is never entered; the step fails and the
                // position stays where it was.
                if (target.IsValid())
                {
                    m_navigating = true;
                    bool result = NavigateTo(m_current + steps);
                    m_navigating = false;
                    return result;
                }
            }
            return false;
        }

        public string[] ShortBackwardList()
        {
            return BackwardList(true, MaxListLength);
        }
        public string[] ShortForwardList()
        {
            return ForwardList(true, MaxListLength);
        }
        public string[] FullBackwardList()
        {
            return BackwardList(false, MaxListLength);
        }
        public string[] FullForwardList()
        {
            return ForwardList(false, MaxListLength);
        }

        
        protected string[] ForwardList(bool shortlist, int maxitems)
        {
            List<string> result = new List<string>();
            for (int i = m_current + 1; i < m_Items.Count && result.Count < maxitems; i++)
                result.Add(shortlist ? m_Items[i].ShortName : m_Items[i].FullName);

            return result.ToArray();
        }
        protected string[] BackwardList(bool shortlist, int maxitems)
        {
            List<string> result = new List<string>();
            // Walks from the nearest older entry outward, so the first name is the one a single
            // back step reaches.
            for (int i = m_current - 1; i >= 0 && result.Count < maxitems; i--)
                result.Add(shortlist ? m_Items[i].ShortName : m_Items[i].FullName);

            return result.ToArray();
        }

        /// <summary>
        /// Clears the navigation history (but does not navigate anywhere)
        /// </summary>
        public void Clear()
        {
            // No target is told it is left; Modified fires with null and Current becomes null.
            m_Items.Clear();
            m_current = -1;
            OnModified(null);
        }

    }
}
