using System.Drawing;
using System.Windows.Forms;

namespace LMWebCreatorCommon
{
    /// <summary>
    /// Restyles a 22x22 icon button: flat, without a border, its face lit while the mouse is over
    /// it or pressed.
    /// </summary>
    public class ButExtender
    {
        private readonly Button m_button;

        public ButExtender(Button button)
        {
            m_button = button;
            button.FlatStyle = FlatStyle.Flat;
            button.FlatAppearance.BorderSize = 0;
            button.FlatAppearance.MouseOverBackColor = SystemColors.GradientInactiveCaption;
            button.FlatAppearance.MouseDownBackColor = SystemColors.GradientActiveCaption;
            button.BackColor = Color.Transparent;
            button.UseVisualStyleBackColor = false;
        }
    }
}
