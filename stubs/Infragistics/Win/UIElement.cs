// Stand-in for Infragistics.Win.UIElement (Infragistics WinForms controls): a spot on a control and the objects shown there.
// A control that can say what lies under a point makes its elements with a hit test.
using System;
using System.Drawing;

namespace Infragistics.Win
{
    public class UIElement
    {
        private readonly Func<Point, object[]> hitTest;
        private readonly object[] contexts;

        // hitTest gives the objects under a point, innermost first (for example a cell, then its row), or null for none.
        public UIElement(Func<Point, object[]> hitTest) : this(hitTest, new object[0]) { }

        private UIElement(Func<Point, object[]> hitTest, object[] contexts)
        {
            this.hitTest = hitTest;
            this.contexts = contexts ?? new object[0];
        }

        public UIElement ElementFromPoint(Point point)
        {
            object[] found = hitTest?.Invoke(point);
            return found == null ? null : new UIElement(hitTest, found);
        }

        public object GetContext(Type type)
        {
            foreach (object o in contexts)
                if (o != null && (type == null || type.IsInstanceOfType(o))) return o;
            return null;
        }
    }
}
