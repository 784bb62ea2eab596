using System;
using System.Windows.Forms;

namespace SolviZa
{
    /// <summary>
    /// Specifies the result of <see cref="GroupedNavigationBarBehaviorBase.HitTest(System.Drawing.Point)"/> logical operation.
    /// </summary>
    public class NavigationBarHitTestResult
    {
        #region Fields

        /// <summary>
        /// Represents the result type of hit test.
        /// </summary>
        public readonly NavigationBarHitTestResultType Type;

        /// <summary>
        /// Represents the container in which hit test was performed.
        /// </summary>
        public readonly System.Windows.Forms.Control Control;

        #endregion

        /// <summary>
        /// Represents the object on which hit was performed.
        /// </summary>
        public object Target;
        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="NavigationBarHitTestResult"/> class.
        /// </summary>
        /// <param name="type">The result type of hit test.</param>
        /// <param name="control">The container in which hit test was performed</param>
        /// <param name="target">The object on which hit was performed.</param>
        public NavigationBarHitTestResult(NavigationBarHitTestResultType type, System.Windows.Forms.Control control, object target)
        {
            // Type and Control are fixed at construction, while Target stays writable after the
            // result is created.
            this.Type = type;
            this.Control = control;
            this.Target = target;
        }

        #endregion
    }
}
