/*
 * Gives a passed control the Verdana 8.25-point font.
 */
using System.Windows.Forms;
using System.Drawing;

namespace LngSelect
{
    public class LocalisedControl
    {
        public static void SetStandards(Control control)
        {
            control.Font = new System.Drawing.Font("Verdana", 8.25f);
        }
    }

}
