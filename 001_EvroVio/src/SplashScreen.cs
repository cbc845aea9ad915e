/*
 * A borderless, top-most form centred on screen, showing the splash image.
 */
using System.Windows.Forms;

namespace EvroVio
{
    public partial class SplashScreen : Form
    {
        public SplashScreen()
        {
            InitializeComponent();
        }
    }
}
