// Stand-in for Skinner.FormSkin (a theme control from outside these sources): a container docked
// behind a borderless form's controls that paints the form's caption and border, moves the form
// when its caption is dragged and closes it from the "x" box. Only the members the designers set.
using System.Drawing;
using System.Windows.Forms;

namespace Skinner
{
    public class FormSkin : ContainerControl
    {
        const int CaptionHeight = 30;
        Point dragStart;
        bool dragging;

        public FormSkin() { SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true); }

        Rectangle CloseBox { get { return new Rectangle(Width - CaptionHeight, 0, CaptionHeight, CaptionHeight); } }

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            g.Clear(BackColor);
            Form form = FindForm();
            using (var caption = new SolidBrush(ForeColor))
            {
                g.DrawString(form != null ? form.Text : Text, Font, caption, 8, (CaptionHeight - Font.Height) / 2);
                g.DrawString("x", Font, caption, CloseBox.X + 10, (CaptionHeight - Font.Height) / 2);
            }
            using (var border = new Pen(ForeColor))
            {
                g.DrawRectangle(border, 0, 0, Width - 1, Height - 1);
                g.DrawLine(border, 0, CaptionHeight, Width, CaptionHeight);
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left || e.Y >= CaptionHeight) return;
            Form form = FindForm();
            if (CloseBox.Contains(e.Location)) { if (form != null) form.Close(); return; }
            dragging = true;
            dragStart = e.Location;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            Form form = FindForm();
            if (dragging && form != null)
                form.Location = new Point(form.Left + e.X - dragStart.X, form.Top + e.Y - dragStart.Y);
        }

        protected override void OnMouseUp(MouseEventArgs e) { base.OnMouseUp(e); dragging = false; }
    }
}
