using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace SolviZa
{
    /// <summary>
    /// Provides an abstract base class for Navigation Bar Group paint managers.
    /// </summary>
    [System.ComponentModel.DesignerCategory("Code")]
    public abstract class NavigationBarGroupItemsContainerPaintManagerBase : IPaintManager, INavigationBarGroupItemsContainerPaintManager, IDisposable
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="NavigationBarGroupItemsContainerPaintManagerBase"/> class.
        /// </summary>
        protected NavigationBarGroupItemsContainerPaintManagerBase()
        {
        }

        #region Protected Methods

        /// <summary>
        /// Paints the item foreground.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        public virtual void PaintItemForeground(NavigationBarItem item, Graphics g)
        {
            Rectangle textRect;
            Rectangle imageRect;

            // Both rectangles are computed before any drawing so that painting and the expand tip
            // check use the same layout for the current display mode.
            this.GetItemPartsBounds(item, g, out textRect, out imageRect);

            Image smallImage = item.GetSmallImage();
            Image largeImage = item.GetLargeImage();

            GroupedNavigationBarItemDisplayMode displayMode = item.GetDisplayMode();
            // Image-only modes return without drawing text, so an item's text is never painted
            // there even when it is set; the expand tip is what shows it.
            switch (displayMode)
            {
                case GroupedNavigationBarItemDisplayMode.LargeImage:
                    {
                        if (largeImage != null)
                        {
                            // The image is drawn into a rectangle sized to its own width and
                            // height, so it is never scaled, only positioned.
                            g.DrawImage(largeImage, imageRect);
                        }

                        return;
                    }

                case GroupedNavigationBarItemDisplayMode.SmallImage:
                    {
                        if (smallImage != null)
                        {
                            g.DrawImage(smallImage, imageRect);
                        }

                        return;
                    }

                case GroupedNavigationBarItemDisplayMode.SmallImageTextHorizontal:
                case GroupedNavigationBarItemDisplayMode.SmallImageTextVertical:
                    {
                        if (smallImage != null)
                        {
                            g.DrawImage(smallImage, imageRect);
                        }

                        // Text is drawn after the image so that, if the rectangles overlap in a
                        // narrow item, the text stays on top.
                        this.DrawItemText(item, textRect, g);

                        break;
                    }

                case GroupedNavigationBarItemDisplayMode.LargeImageTextHorizontal:
                case GroupedNavigationBarItemDisplayMode.LargeImageTextVertical:
                    {
                        if (largeImage != null)
                        {
                            g.DrawImage(largeImage, imageRect);
                        }

                        this.DrawItemText(item, textRect, g);

                        break;
                    }

                case GroupedNavigationBarItemDisplayMode.TextWithoutImage:
                    {
                        this.DrawItemText(item, textRect, g);

                        break;
                    }
            }
        }

        /// <summary>
        /// Gets the bounds of item parts.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        public virtual void GetItemPartsBounds(
            NavigationBarItem item,
            Graphics g,
            out Rectangle textRect,
            out Rectangle imageRect)
        {
            GroupedNavigationBarItemDisplayMode displayMode = item.GetDisplayMode();
            // Each display mode has its own virtual layout method, so a derived paint manager can
            // change one arrangement without touching the others.
            switch (displayMode)
            {
                case GroupedNavigationBarItemDisplayMode.LargeImage:
                    this.GetItemPartsBoundsInLargeImageMode(item, g, out textRect, out imageRect);
                    break;

                case GroupedNavigationBarItemDisplayMode.SmallImage:
                    this.GetItemPartsBoundsInSmallImageMode(item, g, out textRect, out imageRect);
                    break;

                case GroupedNavigationBarItemDisplayMode.SmallImageTextHorizontal:
                    this.GetItemPartsBoundInSmallImageTextHorizontalMode(item, g, out textRect, out imageRect);
                    break;

                case GroupedNavigationBarItemDisplayMode.LargeImageTextHorizontal:
                    this.GetItemPartsBoundsInLargeImageTextHorizontalMode(item, g, out textRect, out imageRect);
                    break;

                case GroupedNavigationBarItemDisplayMode.LargeImageTextVertical:
                    this.GetItemPartsBoundsInLargeImageTextVerticalMode(item, g, out textRect, out imageRect);
                    break;

                case GroupedNavigationBarItemDisplayMode.SmallImageTextVertical:
                    this.GetItemPartsBoundsInSmallImageTextVerticalMode(item, g, out textRect, out imageRect);
                    break;

                case GroupedNavigationBarItemDisplayMode.TextWithoutImage:
                    this.GetItemPartsBoundsInTextWithoutImageMode(item, g, out textRect, out imageRect);
                    break;

                default:
                    // An unknown display mode value is treated as a programming error rather than
                    // falling back to a default layout.
                    throw new ApplicationException();
            }
        }

        /// <summary>
        /// Gets a value indicating the distance between an image and text (horizontal) in pixels.
        /// </summary>
        /// <value>The value representing the distance between an image and text (horizontal) in pixels.</value>
        protected virtual int ItemImageToTextHorizontalDistance
        {
            get
            {
                // Horizontal gap in pixels, used both when laying out the parts and when
                // measuring, so the two stay consistent.
                return 5;
            }
        }
        /// <summary>
        /// Gets a value indicating the distance between an image and text (vertical) in pixels.
        /// </summary>
        /// <value>The value representing the distance between an image and text (vertical) in pixels.</value>
        protected virtual int ItemImageToTextVerticalDistance
        {
            get
            {
                // Vertical gap in pixels, shared by layout and measuring in the same way as the
                // horizontal one.
                return 5;
            }
        }

        /// <summary>
        /// Measures the item size.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="textPreferredSize">The preferred size of item's text.</param>
        /// <returns>Item preferred size.</returns>
        public virtual Size MeasureItem(NavigationBarItem item, out Size textPreferredSize)
        {
            // Image-only modes never measure text, so callers get an empty text size for them; the
            // expand tip check relies on this to reach its image-mode branch.
            textPreferredSize = Size.Empty;

            GroupedNavigationBarItemDisplayMode displayMode = item.GetDisplayMode();
            // This switch must list the same modes as GetItemPartsBounds, or measuring and layout
            // would disagree for an item.
            switch (displayMode)
            {
                case GroupedNavigationBarItemDisplayMode.LargeImage:
                    return this.MeasureItemInLargeImageMode(item);

                case GroupedNavigationBarItemDisplayMode.SmallImage:
                    return this.MeasureItemInSmallImageMode(item);

                case GroupedNavigationBarItemDisplayMode.SmallImageTextHorizontal:
                    return this.MeasureItemInSmallImageTextHorizontalMode(item, out textPreferredSize);

                case GroupedNavigationBarItemDisplayMode.LargeImageTextHorizontal:
                    return this.MeasureItemInLargeImageTextHorizontalMode(item, out textPreferredSize);

                case GroupedNavigationBarItemDisplayMode.LargeImageTextVertical:
                    return this.MeasureItemInLargeImageTextVerticalMode(item, out textPreferredSize);

                case GroupedNavigationBarItemDisplayMode.SmallImageTextVertical:
                    return this.MeasureItemInSmallImageTextVerticalMode(item, out textPreferredSize);

                case GroupedNavigationBarItemDisplayMode.TextWithoutImage:
                    return this.MeasureItemInTextWithoutImageMode(item, out textPreferredSize);

                default:
                    throw new ApplicationException();
            }
        }

        /// <summary>
        /// Paints the item background.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        public abstract void PaintItemBackground(NavigationBarItem item, Graphics g);

        /// <summary>
        /// Paints the container background.
        /// </summary>
        /// <param name="control">The navigation bar group items container.</param>
        /// <param name="g">A graphics object.</param>
        public abstract void PaintContainerBackground(NavigationBarGroupItemsContainer control, Graphics g);

        /// <summary>
        /// Gets item's normal text color.
        /// </summary>
        /// <value>The normal text color of item.</value>
        protected abstract Color ItemNormalTextColor
        {
            get;
        }
        /// <summary>
        /// Gets item's selected text color.
        /// </summary>
        /// <value>The selected text color of item.</value>
        protected abstract Color ItemSelectedTextColor
        {
            get;
        }
        /// <summary>
        /// Gets item's hovered text color.
        /// </summary>
        /// <value>The hovered text color of item.</value>
        protected abstract Color ItemHoveredTextColor
        {
            get;
        }
        /// <summary>
        /// Gets item's disabled text color.
        /// </summary>
        /// <value>The disabled text color of item.</value>
        protected abstract Color ItemDisabledTextColor
        {
            get;
        }
        #endregion

        /// <summary>
        /// Gets the bounds of item parts for small image text vertical display mode. 
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        protected virtual void GetItemPartsBoundsInSmallImageTextVerticalMode(NavigationBarItem item, Graphics g, out Rectangle textRect, out Rectangle imageRect)
        {
            this.GetItemPartsBoundsInImageWithTextVerticalMode(item, g, item.GetSmallImage(), out textRect, out imageRect);
        }
        /// <summary>
        /// Gets the bounds of item parts for large image text vertical display mode. 
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        protected virtual void GetItemPartsBoundsInLargeImageTextVerticalMode(NavigationBarItem item, Graphics g, out Rectangle textRect, out Rectangle imageRect)
        {
            this.GetItemPartsBoundsInImageWithTextVerticalMode(item, g, item.GetLargeImage(), out textRect, out imageRect);
        }

        /// <summary>
        /// Gets the bounds of item parts.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="image">The navigation bar item image.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        protected virtual void GetItemPartsBoundsInImageWithTextVerticalMode(
            NavigationBarItem item,
            Graphics g,
            Image image,
            out Rectangle textRect,
            out Rectangle imageRect)
        {
            textRect = Rectangle.Empty;
            imageRect = Rectangle.Empty;

            // Padding is removed first, so every part is placed inside the padded content area.
            Rectangle itemBounds = Control.DeflateRectangle(item.ClientRectangle, item.GetPadding());

            int top = itemBounds.Top;
            if (image != null)
            {
                // The image is centered horizontally and pinned to the top; with a 60 pixel
                // content width and a 32 pixel image, it starts 14 pixels in.
                imageRect = new Rectangle(itemBounds.Left + (itemBounds.Width - image.Width) / 2, top, image.Width, image.Height);
                // The gap is only added when an image exists, so text-only items start at the top
                // edge.
                top += image.Height + this.ItemImageToTextVerticalDistance; // ItemImageToTextVerticalDistance value (distance between image and text).
            }

            String text = item.Text;
            if (!String.IsNullOrEmpty(text))
            {
                Size textPreferredSize = this.MeasureItemText(item);
                // The left edge is centered on the capped text width, so text wider than the item
                // starts at the content's left edge.
                int left = itemBounds.Left + (itemBounds.Width - Math.Min(itemBounds.Width, textPreferredSize.Width)) / 2;
                // The width is capped at the content width, and the expand tip code compares
                // against this capped width to decide whether the text is cut off.
                textRect = new Rectangle(left, top, Math.Min(itemBounds.Width, textPreferredSize.Width), textPreferredSize.Height);
            }
        }
        /// <summary>
        /// Gets the bounds of item parts for large image text horizontal display mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        protected virtual void GetItemPartsBoundsInLargeImageTextHorizontalMode(NavigationBarItem item, Graphics g, out Rectangle textRect, out Rectangle imageRect)
        {
            this.GetItemPartsBoundsInImageWithTextHorizontalMode(item, g, item.GetLargeImage(), out textRect, out imageRect);
        }
        /// <summary>
        /// Gets the bounds of item parts.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="image">The navigation bar item image.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        protected virtual void GetItemPartsBoundsInImageWithTextHorizontalMode(
            NavigationBarItem item,
            Graphics g,
            Image image,
            out Rectangle textRect,
            out Rectangle imageRect)
        {
            imageRect = Rectangle.Empty;
            textRect = Rectangle.Empty;

            Rectangle itemBounds = Control.DeflateRectangle(item.ClientRectangle, item.GetPadding());

            int left = itemBounds.Left;
            if (image != null)
            {
                // The image is pinned to the left and centered vertically in the content area.
                imageRect = new Rectangle(itemBounds.Left, itemBounds.Top + (itemBounds.Height - image.Height) / 2, image.Width, image.Height);
                left += image.Width + this.ItemImageToTextHorizontalDistance; // ItemImageToTextHorizontalDistance value (distance between image and text).
                // Narrowing the bounds after placing the image keeps the text rectangle from
                // running past the right edge; with 100 pixels of content and a 16 pixel image,
                // 100 - (16 + 5) = 79 pixels remain for text.
                itemBounds.Width -= image.Width + this.ItemImageToTextHorizontalDistance;  // place not occupied by images may be occupied by text.
            }

            String text = item.Text;
            if (!String.IsNullOrEmpty(text))
            {
                Size textPreferredSize = this.MeasureItemText(item);
                int top = itemBounds.Top + (itemBounds.Height - textPreferredSize.Height) / 2;
                // Text takes all remaining width instead of its measured width, so ellipsis
                // trimming applies only when the text is longer than that space.
                textRect = new Rectangle(left, top, itemBounds.Width, textPreferredSize.Height);
            }
        }
        /// <summary>
        /// Gets the bounds of item parts for item images modes (small and large image modes). 
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="image">The navigation bar item image.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        protected virtual void GetItemPartsBoundsInImageMode(NavigationBarItem item, Graphics g, Image image, out Rectangle textRect, out Rectangle imageRect)
        {
            textRect = Rectangle.Empty;

            // With no image both rectangles are empty, so the image-mode expand tip is anchored at
            // the item's top left corner.
            if (image == null)
            {
                imageRect = Rectangle.Empty;
                return;
            }

            Rectangle itemBounds = Control.DeflateRectangle(item.ClientRectangle, item.GetPadding());
            // The image is centered both ways; an image larger than the content area gets negative
            // offsets and spills equally on each side.
            imageRect = new Rectangle(
                itemBounds.Left + (itemBounds.Width - image.Width) / 2,
                itemBounds.Top + (itemBounds.Height - image.Height) / 2,
                image.Width,
                image.Height);
        }
        /// <summary>
        /// Gets the bounds of item parts for text without image mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        protected virtual void GetItemPartsBoundsInTextWithoutImageMode(
            NavigationBarItem item,
            Graphics g,
            out Rectangle textRect,
            out Rectangle imageRect)
        {
            textRect = Rectangle.Empty;
            imageRect = Rectangle.Empty;

            Rectangle itemBounds = Control.DeflateRectangle(item.ClientRectangle, item.GetPadding());

            String text = item.Text;
            if (!String.IsNullOrEmpty(text))
            {
                Size size = this.MeasureItemText(item);
                int top = itemBounds.Top + (itemBounds.Height - size.Height) / 2;
                // Text spans the whole content width and is centered only vertically, so alignment
                // inside that span is left to the drawing flags.
                textRect = new Rectangle(itemBounds.Left, top, itemBounds.Width, size.Height);
            }
        }

        /// <summary>
        /// Gets the bounds of item parts for small image text horizontal display mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        protected virtual void GetItemPartsBoundInSmallImageTextHorizontalMode(NavigationBarItem item, Graphics g, out Rectangle textRect, out Rectangle imageRect)
        {
            this.GetItemPartsBoundsInImageWithTextHorizontalMode(item, g, item.GetSmallImage(), out textRect, out imageRect);
        }
        /// <summary>
        /// Gets the bounds of item parts for small image display mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        protected virtual void GetItemPartsBoundsInSmallImageMode(NavigationBarItem item, Graphics g, out Rectangle textRect, out Rectangle imageRect)
        {
            this.GetItemPartsBoundsInImageMode(item, g, item.GetSmallImage(), out textRect, out imageRect);
        }
        /// <summary>
        /// Gets the bounds of item parts for large image display mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="g">A graphics object.</param>
        /// <param name="textRect">The bounds (in client coordinates) of the navigation bar item text.</param>
        /// <param name="imageRect">The bounds (in client coordinates) of the navigation bar item image.</param>
        protected virtual void GetItemPartsBoundsInLargeImageMode(NavigationBarItem item, Graphics g, out Rectangle textRect, out Rectangle imageRect)
        {
            this.GetItemPartsBoundsInImageMode(item, g, item.GetLargeImage(), out textRect, out imageRect);
        }

        /// <summary>
        /// Measures the item size in large image mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemInLargeImageMode(NavigationBarItem item)
        {
            return this.MeasureItemInImageMode(item, item.GetLargeImage());
        }
        /// <summary>
        /// Measures the item size in small image mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemInSmallImageMode(NavigationBarItem item)
        {
            return this.MeasureItemInImageMode(item, item.GetSmallImage());
        }
        /// <summary>
        /// Measures the item size in large image text vertical mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="textPreferredSize">The preferred size of item's text.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemInLargeImageTextVerticalMode(NavigationBarItem item, out Size textPreferredSize)
        {
            return this.MeasureItemInImageWithTextVerticalMode(item, item.GetLargeImage(), out textPreferredSize);
        }
        /// <summary>
        /// Measures the item size in small image text vertical mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="textPreferredSize">The preferred size of item's text.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemInSmallImageTextVerticalMode(NavigationBarItem item, out Size textPreferredSize)
        {
            return this.MeasureItemInImageWithTextVerticalMode(item, item.GetSmallImage(), out textPreferredSize);
        }
        /// <summary>
        /// Measures the item size in large image text horizontal mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="textPreferredSize">The preferred size of item's text.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemInLargeImageTextHorizontalMode(NavigationBarItem item, out Size textPreferredSize)
        {
            return this.MeasureItemInImageWithTextHorizontalMode(item, item.GetLargeImage(), out textPreferredSize);
        }
        /// <summary>
        /// Measures the item size in small image text horizontal mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="textPreferredSize">The preferred size of item's text.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemInSmallImageTextHorizontalMode(NavigationBarItem item, out Size textPreferredSize)
        {
            return this.MeasureItemInImageWithTextHorizontalMode(item, item.GetSmallImage(), out textPreferredSize);
        }
        /// <summary>
        /// Measures the item size in text without image mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="textPreferredSize">The preferred size of item's text.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemInTextWithoutImageMode(NavigationBarItem item, out Size textPreferredSize)
        {
            textPreferredSize = this.MeasureItemText(item);
            // The padding size adds both sides on each axis, so horizontal padding of 3 on the
            // left and 3 on the right adds 6 to the width.
            return item.GetPadding().Size + textPreferredSize;
        }

        /// <summary>
        /// Measures the item size in item's image with large text vertical mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="image">The item's image.</param>
        /// <param name="textPreferredSize">The preferred size of item's text.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemInImageWithTextVerticalMode(NavigationBarItem item, Image image, out Size textPreferredSize)
        {
            Size itemPreferedSize = new Size();

            if (image != null)
            {
                itemPreferedSize = image.Size;
            }

            String text = item.Text;
            // The gap is counted only when both image and text are present, matching the layout
            // code, which also places text right after the image.
            if ((image != null) && (!String.IsNullOrEmpty(text)))
            {
                itemPreferedSize.Height += this.ItemImageToTextVerticalDistance; // distance between image and text
            }

            textPreferredSize = Size.Empty;
            if (!String.IsNullOrEmpty(text))
            {
                textPreferredSize = this.MeasureItemText(item);
                itemPreferedSize.Height += textPreferredSize.Height;

                // The item width is the wider of the image and the text, since they are stacked
                // vertically.
                if (itemPreferedSize.Width < textPreferredSize.Width)
                {
                    itemPreferedSize.Width = textPreferredSize.Width;
                }
            }

            // Padding is added last, so the image and text sizes above always describe the content
            // area only.
            return itemPreferedSize + item.GetPadding().Size;
        }
        /// <summary>
        /// Measures the item size in item's image with large text horizontal mode.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="image">The item's image.</param>
        /// <param name="textPreferredSize">The preferred size of item's text.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemInImageWithTextHorizontalMode(NavigationBarItem item, Image image, out Size textPreferredSize)
        {
            Size itemPreferedSize = new Size();

            if (image != null)
            {
                itemPreferedSize = image.Size;
            }

            String text = item.Text;
            if ((image != null) && (!String.IsNullOrEmpty(text)))
            {
                // The gap is added only when both parts exist, matching how the horizontal layout
                // advances past the image.
                itemPreferedSize.Width += this.ItemImageToTextHorizontalDistance; // distance between image and text
            }

            textPreferredSize = Size.Empty;
            if (!String.IsNullOrEmpty(text))
            {
                textPreferredSize = this.MeasureItemText(item);
                itemPreferedSize.Width += textPreferredSize.Width;

                // The height is the taller of the image and the text, since they sit side by side.
                if (itemPreferedSize.Height < textPreferredSize.Height)
                {
                    itemPreferedSize.Height = textPreferredSize.Height;
                }
            }

            return itemPreferedSize + item.GetPadding().Size;
        }
        /// <summary>
        /// Measures the item size in item's image mode (small image and large image modes).
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="image">The item's image.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemInImageMode(NavigationBarItem item, Image image)
        {
            Size itemPreferedSize = new Size();

            if (image != null)
            {
                itemPreferedSize = image.Size;
            }

            // An item without an image still measures as its padding, so it keeps a nonzero size
            // whenever padding is set.
            return itemPreferedSize + item.GetPadding().Size;
        }

        /// <summary>
        /// Measures the item's text.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <returns>Item preferred size.</returns>
        protected virtual Size MeasureItemText(NavigationBarItem item)
        {
            String text = item.Text;
            // Empty text measures as zero so that measuring and layout for empty or null text do
            // not need a font.
            if (String.IsNullOrEmpty(text))
            {
                return Size.Empty;
            }

            // Measurement goes through GDI with the same native font handle used for drawing, so
            // measured and drawn widths match.
            return GdiUtilities.MeasureText(Rectangle.Empty, item.GetItemsNativeFont().FontHandle, 0, text);
        }

        /// <summary>
        /// Draws the item text.
        /// </summary>
        /// <param name="item">The navigation bar item.</param>
        /// <param name="rectangle">A navigation bar item bounds (in client coordinates).</param>
        /// <param name="g">A graphics object.</param>
        protected virtual void DrawItemText(NavigationBarItem item, Rectangle rectangle, Graphics g)
        {
            String text = item.Text;
            if (String.IsNullOrEmpty(text))
            {
                return;
            }

            // Disabled takes priority over hovered, but Selected is checked afterwards and
            // overrides both, including for a disabled selected item.
            Color textColor = this.ItemNormalTextColor;
            if (!item.Enabled)
            {
                textColor = this.ItemDisabledTextColor;
            }
            else if (item.Hovered)
            {
                textColor = this.ItemHoveredTextColor;
            }

            if (item.Selected)
            {
                textColor = this.ItemSelectedTextColor;
            }

            // Sets text flags (DT_END_ELLIPSIS | DT_VCENTER)
            int textFlags = 0x8004;

            // Draws text
            GdiUtilities.DrawText(item, g, rectangle, item.GetItemsNativeFont().FontHandle, textColor, textFlags, text);
        }

        /// <summary>
        /// Releases resources used by the paint manager.
        /// </summary>
        public void Dispose()
        {
        }
    }
}
