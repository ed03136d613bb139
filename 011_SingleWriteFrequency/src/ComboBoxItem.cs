/*
 * Pairs a display string with an integer, so anything that shows items through ToString shows the
 * text while GetValue returns the paired number.
 */
using System;



namespace Single_Write_Frequency
{
    public class ComboBoxItem
    {
        String dispValue;
        int val;

        public ComboBoxItem(String displayValue, int value)
        {
          dispValue = displayValue;
          val = value;
        }

        /// <summary>
        /// Returning only the display text keeps the integer out of what is shown.
        /// </summary>
        public override string ToString()
          {
            return dispValue;
          }
 
        public int GetValue
        {
            get
            {
                return val;
            }
        }
    }
}
