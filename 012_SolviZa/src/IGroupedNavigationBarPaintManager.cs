/*
 * Defines the drawing and measuring contract for the grouped navigation bar. A factory exposes two
 * managers. One paints, measures, lays out and pads the bar's own parts: caption and its buttons,
 * group headers, icon bar, drop-downs, and the minimized content popup with its resizer. The other
 * handles the group items container and its items. Controls pass themselves, and usually a
 * Graphics, and draw or size themselves from the results.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolviZa
{
    /// <summary>
    /// Adds access to the two navigation bar managers on top of the general factory contract; both
    /// properties are read-only.
    /// </summary>
    public interface INavigationBarPaintManagerFactory : IPaintManagerFactory, IDisposable
    {
        IGroupedNavigationBarPaintManager GroupedNavigationBarPaintManager { get; }
        INavigationBarGroupItemsContainerPaintManager NavigationBarGroupItemsContainerPaintManager { get; }
    }

    public interface IGroupedNavigationBarPaintManager : IPaintManager, IDisposable
    {
        void PaintCaptionBackground(NavigationBarCaption control, Graphics g);
        /// <summary>
        /// The caller supplies the text rectangle, typically sized using MeasureCaptionText.
        /// </summary>
        void PaintCaptionText(NavigationBarCaption control, Graphics g, Rectangle textRectangle);
        Size MeasureCaptionText(NavigationBarCaption control, Graphics g);

        void PaintOutlookIconBarBackground(NavigationBarOutlookIconBar control, Graphics g);

        void PaintGroupHeaderBackground(NavigationBarGroupHeader header, Graphics g);
        void PaintGroupHeaderForeground(NavigationBarGroupHeader header, Graphics g);
        /// <summary>
        /// This is the minimized-bar counterpart of PaintGroupHeaderForeground and pairs with
        /// MeasureGroupHeaderMinimized.
        /// </summary>
        void PaintGroupHeaderForegroundMinimized(NavigationBarGroupHeader header, Graphics g);
        void PaintGroupHeaderExpandButton(NavigationBarGroupHeaderExpandButton button, Graphics g);
        /// <summary>
        /// Unlike the Measure methods, this positions the expand button inside its header instead
        /// of returning a size.
        /// </summary>
        void LayoutGroupHeaderExpandButton(NavigationBarGroupHeader header, NavigationBarGroupHeaderExpandButton button);
        Size MeasureGroupHeaderExpandButton(NavigationBarGroupHeaderExpandButton button, Graphics g);
        /// <summary>
        /// Header sizes are measured without a Graphics argument.
        /// </summary>
        Size MeasureGroupHeader(NavigationBarGroupHeader item);
        Size MeasureGroupHeaderMinimized(NavigationBarGroupHeader item);
        /// <summary>
        /// Returns a height in pixels for the line drawn above group headers.
        /// </summary>
        int MeasureGroupHeaderUpperBorderLineHeight(GroupedNavigationBar control);
        void PaintGroupHeaderUpperBorderLine(NavigationBarGroupHeaderUpperBorderLine control, Graphics g);
        /// <summary>
        /// Returns the splitter height used between headers in Outlook mode.
        /// </summary>
        int MeasureOutlookHeadersSplitterHeight(GroupedNavigationBar control);
        void PaintOutlookHeadersSplitter(NavigationBarOutlookHeadersSplitter control, Graphics g);
        void PaintOutlookIconBarHeaderButtonBackground(NavigationBarOutlookIconBarHeaderButton control, Graphics g);
        void PaintNavigationBarBackground(GroupedNavigationBar control, Graphics g);
        void PaintNavigationBarForeground(GroupedNavigationBar control, Graphics g);
        /// <summary>
        /// The two icon bar paddings are separate: one for the bar, one for its header buttons.
        /// </summary>
        Padding GetOutlookIconBarPadding(NavigationBarOutlookIconBar control);
        Padding GetOutlookIconBarHeaderButtonPadding(NavigationBarOutlookIconBar control);
        Padding GetNavigationBarBorderSize(GroupedNavigationBar control, Graphics g);

        void PaintNavigationBarOutlookIconBarDropDownBackground(NavigationBarOutlookIconBarDropDown control, Graphics g);
        void PaintNavigationBarOutlookIconBarDropDownForeground(NavigationBarOutlookIconBarDropDown control, Graphics g);
        /// <summary>
        /// Measures the whole icon bar drop-down in one Size.
        /// </summary>
        Size MeasureNavigationBarOutlookIconBarDropDown(NavigationBarOutlookIconBarDropDown control, Graphics g);

        void PaintNavigationBarMinimizeButtonBackground(NavigationBarCaptionMinimizeButton control, Graphics g);
        void PaintNavigationBarMinimizeButtonForeground(NavigationBarCaptionMinimizeButton control, Graphics g);
        Size MeasureNavigationBarMinimizeButton(NavigationBarCaptionMinimizeButton control, Graphics g);
        void PaintNavigationBarCloseButtonBackground(NavigationBarCaptionCloseButton control, Graphics g);
        void PaintNavigationBarCloseButtonForeground(NavigationBarCaptionCloseButton control, Graphics g);
        Size MeasureNavigationBarCloseButton(NavigationBarCaptionCloseButton control, Graphics g);

        void PaintNavigationBarMinimizedContentDropDownBackground(NavigationBarOutlookMinimizedContentDropDown control, Graphics g);
        void PaintNavigationBarMinimizedContentDropDownForeground(NavigationBarOutlookMinimizedContentDropDown control, Graphics g);
        /// <summary>
        /// Only a width is measured for the minimized content drop-down.
        /// </summary>
        int MeasureNavigationBarMinimizedContentDropDownWidth(NavigationBarOutlookMinimizedContentDropDown control, Graphics g);

        void PaintNavigationBarMinimizedContentPopupChildControlBackground(NavigationBarOutlookMinimizedContentPopupChildControl control, Graphics g);
        /// <summary>
        /// Provides the inner padding of the minimized content popup.
        /// </summary>
        Padding GetNavigationBarMinimizedContentPopupChildControlPadding(NavigationBarOutlookMinimizedContentPopupChildControl control, Graphics g);

        void PaintNavigationBarMinimizedContentPopupHResizerBackground(NavigationBarOutlookMinimizedContentPopupHResizer control, Graphics g);
        /// <summary>
        /// NavigationBarOutlookMinimizedContentPopupHResizer.GetPreferredSize uses this value as
        /// the resizer's width.
        /// </summary>
        int MeasureNavigationBarMinimizedContentPopupHResizerWidth(NavigationBarOutlookMinimizedContentPopupHResizer control, Graphics g);
    }

    public interface INavigationBarGroupItemsContainerPaintManager : IPaintManager, IDisposable
    {
        void PaintContainerBackground(NavigationBarGroupItemsContainer control, Graphics g);
        void PaintItemBackground(NavigationBarItem item, Graphics g);
        void PaintItemForeground(NavigationBarItem item, Graphics g);
        /// <summary>
        /// Returns the text and image areas of an item through two out rectangles, so both are
        /// computed in one call.
        /// </summary>
        void GetItemPartsBounds(NavigationBarItem item, Graphics g, out Rectangle textRect, out Rectangle imageRect);
        /// <summary>
        /// Returns the item's overall size and also outputs the text's preferred size separately.
        /// </summary>
        Size MeasureItem(NavigationBarItem item, out Size textPreferredSize);
    }
}
