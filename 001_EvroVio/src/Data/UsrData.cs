/*
 * Holds the user data that Configuration saves and loads through XmlSerializer: the activated
 * ticket list plus two index values. The rotate methods step _lastUpdated cyclically through the
 * list's indices, and LastUsed is left unchanged by them.
 */
using System.Collections.Generic;

namespace EvroVio.Data
{
    public class UsrData
    {
        private int _lastUsed;
        private int _lastUpdated;
        private List<string> _activatedTickets;

        public UsrData()
        {
            _activatedTickets = new List<string>();
            _lastUsed = 0;
            _lastUpdated = 0;
        }

        public List<string> ActivatedTickets
        {
            get { return _activatedTickets; }
            set { _activatedTickets = value; }
        }
        public int LastUsed
        {
            get { return _lastUsed; }
            set { _lastUsed = value; }
        }
        public int LastUpdated
        {
            get { return _lastUpdated; }
            set { _lastUpdated = value; }
        }

        public string ToString()
        {
            List<string> dataList = new List<string>();

            string returnString = "";
            // Each line is prefixed with this fixed indent.
            string padding = "                                     ";

            dataList.Add(" ");
            dataList.Add("User Data:");
            dataList.Add("----------------------------");
            dataList.Add(string.Format("Last used [index]:    {0}", _lastUsed));
            dataList.Add(string.Format("Last updated [index]: {0}", _lastUpdated));
            dataList.Add(string.Format("Tickets:  {0}", _activatedTickets.Count));
            foreach (string ticket in _activatedTickets)
            {
                dataList.Add(ticket);
            }

            foreach (string item in dataList)
            {
                returnString += padding;
                returnString += string.Format("{0,-5}", item);
                returnString += "\n";
            }

            return returnString;
        }

        public void RotateLastUpdated()
        {
            // Wraps forward. With 3 tickets the index goes 0→1→2→0. With an empty list the test is
            // 0 < -1, so the index becomes 0.
            if (_lastUpdated < (this.ActivatedTickets.Count - 1))
                _lastUpdated += 1;
            else
                _lastUpdated = 0;
        }
        public void RotateBackwards()
        {
            // Wraps backward. With 3 tickets the index goes 0→2. With an empty list it becomes -1.
            if (_lastUpdated > 0)
                _lastUpdated -= 1;
            else
                _lastUpdated = ActivatedTickets.Count - 1;
        }
    }
}
