/*
 * Custom WinForms menu palette. Selected items get a yellow or orange look and a red border, and
 * every other color comes from ProfessionalColorTable.
 */
using System.Drawing;
using System.Windows.Forms;

namespace EvroVio.common
{
    public class LanvonoColors : ProfessionalColorTable
    {

        public override Color MenuItemSelected { get => Color.Yellow; }
        public override Color MenuItemSelectedGradientBegin { get => Color.Orange; }
        public override Color MenuItemSelectedGradientEnd { get => Color.Yellow; }
        public override Color MenuItemBorder { get => Color.Red; }

    }
}
