using System.Drawing;

namespace SolviZa
{
    /// <summary>
    /// The paint manager for Navigation Bar by Office 2007 color table ( based on elements glyphs - images).
    /// </summary>
    [System.ComponentModel.DesignerCategory("Code")]
    public abstract class NavigationBarGroupItemsContainerPaintManagerOffice2007ThemeBase : NavigationBarGroupItemsContainerPaintManagerBase
    {
        #region Protected Methods

        /// <summary>
        /// Paints the container glyph.
        /// </summary>
        /// <param name="control">The navigation bar group items container.</param>
        /// <param name="g">A graphics object.</param>
        public override void PaintContainerBackground(NavigationBarGroupItemsContainer control, Graphics g)
        {
            // The container background is drawn over the whole client area as a glyph supplied by
            // the derived theme.
            this.ContainerBackgroundGlyph.Render(control, g, control.ClientRectangle);
        }
        /// <summary>
        /// Paints the item background.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        public override void PaintItemBackground(NavigationBarItem item, Graphics g)
        {
            this.GetItemBackgroundGlyph(item).Render(item, g, item.ClientRectangle);
        }
        #endregion
        /// <summary>
        /// Gets item background glyph.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <returns>The glyph used for item background rendering.</returns>
        private Glyph GetItemBackgroundGlyph(NavigationBarItem item)
        {
            // Pressed is treated as selected, so an action item being held down shows the selected
            // look.
            if (item.Hovered)
            {
                if (item.Selected || item.Pressed)
                {
                    return this.ItemSelectedHoveredBackgroundGlyph;
                }

                return this.ItemHoveredBackgroundGlyph;
            }
            else
            {
                if (item.Selected || item.Pressed)
                {
                    return this.ItemSelectedBackgroundGlyph;
                }

                return this.ItemNormalBackgroundGlyph;
            }
        }
        #region Protected Abstract Properties

        /// <summary>
        /// Gets the container background glyph.
        /// </summary>
        /// <value>Container background glyph.</value>
        protected abstract Glyph ContainerBackgroundGlyph { get; }

        /// <summary>
        /// Gets item background glyph in normal appearance state.
        /// </summary>
        /// <value>Item normal background glyph.</value>
        protected abstract Glyph ItemNormalBackgroundGlyph { get; }
        /// <summary>
        /// Gets item background glyph in hovered state.
        /// </summary>
        /// <value>Item hovered background glyph.</value>
        protected abstract Glyph ItemHoveredBackgroundGlyph { get; }
        /// <summary>
        /// Gets item background glyph in selected state.
        /// </summary>
        /// <value>Item selected background glyph.</value>
        protected abstract Glyph ItemSelectedBackgroundGlyph { get; }
        /// <summary>
        /// Gets item background glyph in hovered/selected state.
        /// </summary>
        /// <value>Item selected/hovered background glyph.</value>
        protected abstract Glyph ItemSelectedHoveredBackgroundGlyph { get; }
        #endregion
    }
}
