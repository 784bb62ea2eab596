/*
 * Holds the state of one group in a GroupedNavigationBar: title, tooltip, images, visibility,
 * content control, size mode and expanded state. Each setter returns early on an unchanged value.
 * After a change it either raises a change event that header controls listen to, or calls back
 * into the owning bar so layout is recomputed. Expanded is stored in the group only in Windows
 * mode, and in the other modes it reads and writes the bar's ExpandedGroup. Event subscription
 * uses compare-exchange loops so that concurrent add and remove calls do not overwrite one
 * another.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Threading;
using System.Drawing;

namespace SolviZa
{
    /// <exclude/>
    [Designer("SolviZa.NavigationBarGroupDesigner, SolviZa.NavigationBar.Design, Version=4.3.0.0, Culture=neutral, PublicKeyToken=3a2b400713aae6e0")]
    [ToolboxItem(false)]
    public class NavigationBarGroup : DesignableComponent
    {
		private System.Windows.Forms.Control _contentControl;
        private string _title;
        private object _tag;
        private string _toolTip;
        private NavigationBarGroupContentSizeMode _contentSizeMode;
        /// <summary>
        /// While this is null the group is unattached: Expanded reads true, writes to Expanded are
        /// dropped, and setters skip notifying a bar.
        /// </summary>
        private GroupedNavigationBar _groupedNavigationBar;
        /// <summary>
        /// Handler lists behind the custom event accessors below. The property setters invoke them
        /// directly.
        /// </summary>
        private EventHandler _titleChanged;
        private EventHandler _toolTipChanged;
        private EventHandler _expandedChanged;
        private PropertyChangedEventHandler<System.Windows.Forms.Control> _contentControlChanged;
        private EventHandler _visibleChanged;

        public NavigationBarGroup()
        {

        }

        [Description("Gets or sets title for the group.")]
        [DefaultValue((string)null)]
        public string Title
        {
            get { return _title; }
            set 
            {
                // Strings compare by value, so assigning an equal title raises no TitleChanged.
                if (_title == value)
                    return;

                _title = value;

                if (_titleChanged != null)
                    _titleChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Hidden from the property grid and from designer serialization. No event is raised and
        /// the bar is not notified when it changes.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public object Tag
        {
            get { return _tag; }
            set 
            {
                if (_tag == value)
                    return;

                _tag = value;
            }
        }

        [Description("Gets or sets a tool tip text for this group.")]
        [DefaultValue((string)null)]
        public string ToolTip
        {
            get { return _toolTip; }
            set 
            {
                if (_toolTip == value)
                    return;

                _toolTip = value;

                if (_toolTipChanged != null)
                    _toolTipChanged(this, EventArgs.Empty);
            }
        }

        [Description("Gets or sets the content size mode for this group.")]
        [DefaultValue(NavigationBarGroupContentSizeMode.PreserveTheLastContentControlHeight)]
        public NavigationBarGroupContentSizeMode ContentSizeMode
        {
            get { return _contentSizeMode; }
            set 
            {
                if (_contentSizeMode == value)
                    return;

                _contentSizeMode = value;

                // A new mode only makes the bar recompute group sizes. Without an attached bar the
                // value is just stored.
                if (GroupedNavigationBar != null)
                {
                    GroupedNavigationBar.ReflectGroupPreferredSizeChanged();
                }
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public GroupedNavigationBar GroupedNavigationBar
        {
            get { return _groupedNavigationBar; }
            set 
            {
                // Setting the owner only stores the reference: no event is raised and the bar is
                // not called.
                if (_groupedNavigationBar == value)
                    return;

                _groupedNavigationBar = value;
            }
        }

        [Description("Occurs when Title property value changes.")]
        public event EventHandler TitleChanged
        {
            // A lock-free add takes a snapshot, combines it with the new handler, and publishes
            // the result only if the field still holds that snapshot. Otherwise it retries with
            // the value CompareExchange returned. Combining with null leaves the list as it was.
            add
        	{
                EventHandler titleChanged = _titleChanged;
        		EventHandler actualValue;
        		do 
                {
                    actualValue = titleChanged;
                    var desiredValue = (EventHandler)Delegate.Combine(actualValue, value);
                    titleChanged = Interlocked.CompareExchange(ref _titleChanged, desiredValue, actualValue);
        		} while (titleChanged != actualValue);
        	}
        	// Uses the same retry loop with Delegate.Remove, so removing a handler that was never
        	// added leaves the list unchanged.
        	remove
        	{
                EventHandler titleChanged = _titleChanged;
        		EventHandler actualValue;
        		do 
                {
                    actualValue = titleChanged;
                    var desiredValue = (EventHandler)Delegate.Remove(actualValue, value);
                    titleChanged = Interlocked.CompareExchange(ref _titleChanged, desiredValue, actualValue);
        		} while (titleChanged != actualValue);
        	}
        }

        [Description("Occurs when ToolTip property value changes.")]
        public event EventHandler ToolTipChanged
        {
            // Uses the same compare-exchange pattern as TitleChanged, and the ToolTip setter
            // raises this event.
            add
        	{
                EventHandler toolTipChanged = _toolTipChanged;
        		EventHandler actualValue;
        		do 
                {
                    actualValue = toolTipChanged;
                    var desiredValue = (EventHandler)Delegate.Combine(actualValue, value);
                    toolTipChanged = Interlocked.CompareExchange(ref _toolTipChanged, desiredValue, actualValue);
        		} while (toolTipChanged != actualValue);
        	}
        	remove
        	{
                EventHandler toolTipChanged = _toolTipChanged;
        		EventHandler actualValue;
        		do 
                {
                    actualValue = toolTipChanged;
                    var desiredValue = (EventHandler)Delegate.Remove(actualValue, value);
                    toolTipChanged = Interlocked.CompareExchange(ref _toolTipChanged, desiredValue, actualValue);
        		} while (toolTipChanged != actualValue);
        	}
        }

        [Description("Occurs when Expanded property value changes.")]
        public event EventHandler ExpandedChanged
        {
            // Uses the same compare-exchange pattern. OnExpandedChanged raises this event, and the
            // Expanded setter reaches that method only in Windows mode.
            add
            {
                EventHandler expandedChanged = _expandedChanged;
                EventHandler actualValue;
                do
                {
                    actualValue = expandedChanged;
                    var desiredValue = (EventHandler)Delegate.Combine(actualValue, value);
                    expandedChanged = Interlocked.CompareExchange(ref _expandedChanged, desiredValue, actualValue);
                } while (expandedChanged != actualValue);
            }
            remove
            {
                EventHandler expandedChanged = _expandedChanged;
                EventHandler actualValue;
                do
                {
                    actualValue = expandedChanged;
                    var desiredValue = (EventHandler)Delegate.Remove(actualValue, value);
                    expandedChanged = Interlocked.CompareExchange(ref _expandedChanged, desiredValue, actualValue);
                } while (expandedChanged != actualValue);
            }
        }

        [Description("Occurs when ContentControl property value changes.")]
        public event PropertyChangedEventHandler<System.Windows.Forms.Control> ContentControlChanged
        {
            // Uses the same compare-exchange pattern. Handlers receive the previous control in the
            // event args and read the new one from ContentControl.
            add
            {
                PropertyChangedEventHandler<System.Windows.Forms.Control> contentControlChanged = _contentControlChanged;
                PropertyChangedEventHandler<System.Windows.Forms.Control> actualValue;
                do
                {
                    actualValue = contentControlChanged;
                    var desiredValue = (PropertyChangedEventHandler<System.Windows.Forms.Control>)Delegate.Combine(actualValue, value);
                    contentControlChanged = Interlocked.CompareExchange(ref _contentControlChanged, desiredValue, actualValue);
                } while (contentControlChanged != actualValue);
            }
            remove
            {
                PropertyChangedEventHandler<System.Windows.Forms.Control> contentControlChanged = _contentControlChanged;
                PropertyChangedEventHandler<System.Windows.Forms.Control> actualValue;
                do
                {
                    actualValue = contentControlChanged;
                    var desiredValue = (PropertyChangedEventHandler<System.Windows.Forms.Control>)Delegate.Remove(actualValue, value);
                    contentControlChanged = Interlocked.CompareExchange(ref _contentControlChanged, desiredValue, actualValue);
                } while (contentControlChanged != actualValue);
            }
        }

        [Description("Gets or sets the control that is used as a content control.")]
        public System.Windows.Forms.Control ContentControl
        {
			get { return _contentControl; }
			set
			{
			    // Assigning the current control again does nothing, so no container is re-linked
			    // and no event fires.
			    if (_contentControl == value)
			        return;

			    var oldContentControl = _contentControl;

				_contentControl = value;

                // Order matters: the new control is linked to this group if it is an items
                // container, then the old container is detached with Group = null, and the event
                // fires last so handlers see both links already updated.
                var itemsContainer = _contentControl as NavigationBarGroupItemsContainer;
                if (itemsContainer != null)
                {
                    itemsContainer.Group = this;
                }
                if (oldContentControl != null)
                {
                    itemsContainer = oldContentControl as NavigationBarGroupItemsContainer;
                    if (itemsContainer != null)
                    {
                        itemsContainer.Group = null;
                    }
                }


                if (_contentControlChanged != null)
                {
                    _contentControlChanged(this, new PropertyChangedEventArgs<System.Windows.Forms.Control>(oldContentControl));
                }
			}
        }

        /// <summary>
        /// Internal, so code elsewhere in the assembly can raise ExpandedChanged. Within this class
        /// it is called only from the Windows-mode branch of the Expanded setter.
        /// </summary>
        internal void OnExpandedChanged()
        {
            if (_expandedChanged != null)
                _expandedChanged(this, EventArgs.Empty);
        }

        /// <summary>
        /// Defaults to true. A change raises VisibleChanged but does not call the bar; the Expanded
        /// setter reads it when deciding whether a collapse is allowed.
        /// </summary>
        private bool _visible = true;
        [Description("Gets or sets a boolean flag that determines if the group is visible.")]
        [DefaultValue(true)]
        public bool Visible
        {
            get { return _visible; }
            set
            {
                if (_visible == value)
                    return;

                _visible = value;

                if (_visibleChanged != null)
                    _visibleChanged(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Used only in Windows mode. In Accordion and Outlook modes the expanded state is derived
        /// from the bar's ExpandedGroup.
        /// </summary>
        private bool _expanded = true;

        [Description("Occurs when Visible property value changes.")]
        public event EventHandler VisibleChanged
        {
            add
            {
                EventHandler visibleChanged = _visibleChanged;
                EventHandler actualValue;
                do
                {
                    actualValue = visibleChanged;
                    var desiredValue = (EventHandler)Delegate.Combine(actualValue, value);
                    visibleChanged = Interlocked.CompareExchange(ref _visibleChanged, desiredValue, actualValue);
                } while (visibleChanged != actualValue);
            }
            remove
            {
                EventHandler visibleChanged = _visibleChanged;
                EventHandler actualValue;
                do
                {
                    actualValue = visibleChanged;
                    var desiredValue = (EventHandler)Delegate.Remove(actualValue, value);
                    visibleChanged = Interlocked.CompareExchange(ref _visibleChanged, desiredValue, actualValue);
                } while (visibleChanged != actualValue);
            }
        }

        [Description("Gets or sets the boolean flag that indicates if the group is expanded.")]
        [DefaultValue(true)]
        public bool Expanded
        {
            get
            {
                // A group without a bar always reads as expanded, whatever was last assigned.
                if (GroupedNavigationBar == null)
                    return true;

                // In Accordion and Outlook modes at most one group is expanded: the one the bar points to.
                if (GroupedNavigationBar.BehaviorMode != GroupedNavigationBarBehaviorMode.Windows)
                    return GroupedNavigationBar.ExpandedGroup == this;

                return _expanded;
            }
            set
            {
                // Assignments made before the group is attached are dropped, so a false set then
                // is lost and _expanded stays true.
                if (GroupedNavigationBar == null)
                    return;

                if (GroupedNavigationBar.BehaviorMode != GroupedNavigationBarBehaviorMode.Windows)
                {
                    // In Accordion and Outlook modes, collapsing the expanded group clears ExpandedGroup;
                    // collapsing another group changes nothing. AllowExpandOrCollapse is not checked here.
                    if (value)
                        GroupedNavigationBar.ExpandedGroup = this;
                    else if (GroupedNavigationBar.ExpandedGroup == this)
                        GroupedNavigationBar.ExpandedGroup = null;

                    return;
                }

                // In Windows mode the checks run in this order: unchanged value, then
                // AllowExpandOrCollapse, then the last-expanded-group guard. Only a change that
                // passes all three reaches the event.
                if (_expanded == value)
                    return;

                if (!AllowExpandOrCollapse)
                    return;

                // A collapse is refused when the bar disallows collapsing every group, its
                // ExpandedGroupCount is 1 and this group is visible. A hidden group may still
                // collapse in that situation.
                if (!value && !GroupedNavigationBar.AllowCollapseAllGroups && 
                    GroupedNavigationBar.ExpandedGroupCount == 1 && Visible)
                    return;

                _expanded = value;

                OnExpandedChanged();
            }
        }

        /// <summary>
        /// Defaults to true. The Expanded setter checks it only in Windows mode, and only in
        /// Windows mode does a change ask the bar to recompute group sizes.
        /// </summary>
        private bool _allowExpandOrCollapse = true;
        [DefaultValue(true)]
        [Description("Gets or sets a boolean flag that determines if group can be expanded or collapsed by user.")]
        public bool AllowExpandOrCollapse
        {
            get { return _allowExpandOrCollapse; }
            set
            {
                if (_allowExpandOrCollapse == value)
                    return;

                _allowExpandOrCollapse = value;

                if (GroupedNavigationBar != null && GroupedNavigationBar.BehaviorMode == GroupedNavigationBarBehaviorMode.Windows)
                {
                    GroupedNavigationBar.ReflectGroupPreferredSizeChanged();
                }
            }
        }

        /// <summary>
        /// The ShouldSerialize and Reset pairs tell the designer to serialize an image only when
        /// one is set. Reset clears the field directly, skipping the setter's bar notification and
        /// refresh.
        /// </summary>
        public bool ShouldSerializeSmallImage()
        {
            return _smallImage != null;
        }

        public void ResetSmallImage()
        {
            _smallImage = null;
        }

        public bool ShouldSerializeLargeImage()
        {
            return _largeImage != null;
        }

        public void ResetLargeImage()
        {
            _largeImage = null;
        }

        private Image _smallImage;
        /// <summary>
        /// Virtual. A new image makes the bar recompute group sizes and then repaint; with no bar
        /// attached, the image is only stored.
        /// </summary>
        public virtual Image SmallImage
        {
            get { return _smallImage; }
            set
            {
                if (_smallImage == value)
                    return;

                _smallImage = value;

                if (GroupedNavigationBar != null)
                {
                    GroupedNavigationBar.ReflectGroupPreferredSizeChanged();
                    GroupedNavigationBar.Refresh();
                }
            }
        }

        private Image _largeImage;
        /// <summary>
        /// Behaves like SmallImage: a change on an attached group recomputes group sizes and
        /// repaints the bar.
        /// </summary>
        public virtual Image LargeImage
        {
            get { return _largeImage; }
            set
            {
                if (_largeImage == value)
                    return;

                _largeImage = value;

                if (GroupedNavigationBar != null)
                {
                    GroupedNavigationBar.ReflectGroupPreferredSizeChanged();
                    GroupedNavigationBar.Refresh();
                }
            }
        }
    }
}
