// Stand-in for Crownwood.DotNetMagic.Controls.StatusBarControl and StatusPanel, the status bars of
// an outside UI control library that 004_Zennoza uses. The bar is a Panel docked at the bottom that
// lays its panels out from left to right; each StatusPanel is a Panel that draws its Text and Image
// and holds child controls (e.g. a progress bar).
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Common;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>One field of a status bar.</summary>
    public class StatusPanel : Panel
    {
        private Image image;
        private StringAlignment alignment = StringAlignment.Near;
        private StatusBarPanelAutoSize autoSizing = StatusBarPanelAutoSize.None;
        private int requestedWidth = 100;

        public StatusPanel()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint, true);
            BorderStyle = BorderStyle.Fixed3D;
        }

        [Browsable(true)]
        public override string Text
        {
            get { return base.Text; }
            set { base.Text = value; Invalidate(); }
        }

        public Image Image
        {
            get { return image; }
            set { image = value; Invalidate(); }
        }

        public StringAlignment Alignment
        {
            get { return alignment; }
            set { alignment = value; Invalidate(); }
        }

        /// <summary>Spring: the panel takes the width that the other panels leave.</summary>
        public StatusBarPanelAutoSize AutoSizing
        {
            get { return autoSizing; }
            set { autoSizing = value; (Parent as StatusBarControl)?.ArrangePanels(); }
        }

        public int RequestedWidth
        {
            get { return requestedWidth; }
            set { requestedWidth = value; (Parent as StatusBarControl)?.ArrangePanels(); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var area = ClientRectangle;
            if (image != null)
            {
                int size = Math.Min(area.Height, 16);
                e.Graphics.DrawImage(image, area.Left + 1, area.Top + (area.Height - size) / 2, size, size);
                area = new Rectangle(area.Left + size + 3, area.Top, Math.Max(0, area.Width - size - 3), area.Height);
            }
            using (var format = new StringFormat(StringFormatFlags.NoWrap))
            using (var brush = new SolidBrush(ForeColor))
            {
                format.Alignment = alignment;
                format.LineAlignment = StringAlignment.Center;
                format.Trimming = StringTrimming.EllipsisCharacter;
                e.Graphics.DrawString(Text ?? "", Font, brush, area, format);
            }
        }
    }

    /// <summary>The panels of a status bar in their order.</summary>
    public class StatusPanelCollection : CollectionBase
    {
        private readonly StatusBarControl owner;

        internal StatusPanelCollection(StatusBarControl owner)
        {
            this.owner = owner;
        }

        public StatusPanel this[int index]
        {
            get { return (StatusPanel)List[index]; }
        }

        public void AddRange(StatusPanel[] panels)
        {
            foreach (var panel in panels) List.Add(panel);
        }

        protected override void OnInsertComplete(int index, object value)
        {
            owner.Controls.Add((StatusPanel)value);
            owner.ArrangePanels();
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            owner.Controls.Remove((StatusPanel)value);
            owner.ArrangePanels();
        }

        protected override void OnClear()
        {
            foreach (StatusPanel panel in InnerList) owner.Controls.Remove(panel);
        }

        protected override void OnClearComplete()
        {
            owner.ArrangePanels();
        }
    }

    /// <summary>A status bar of StatusPanels docked at the bottom of its form.</summary>
    public class StatusBarControl : Panel
    {
        private const int Gap = 2;
        private readonly StatusPanelCollection panels;
        private bool sizingGrip = true;

        public StatusBarControl()
        {
            panels = new StatusPanelCollection(this);
            Dock = DockStyle.Bottom;
            Height = 24;
            SetStyle(ControlStyles.ResizeRedraw, true);
        }

        public StatusPanelCollection StatusPanels
        {
            get { return panels; }
        }

        /// <summary>
        /// Style and IDE2005GradBack are only stored, and the bar paints as a plain Panel. In
        /// DotNetMagic, Style sets the drawn look of the status bar.
        /// </summary>
        public VisualStyle Style { get; set; }
        public bool IDE2005GradBack { get; set; }

        public bool SizingGrip
        {
            get { return sizingGrip; }
            set { sizingGrip = value; ArrangePanels(); }
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            ArrangePanels();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (sizingGrip && Parent is Form form && form.FormBorderStyle == FormBorderStyle.Sizable)
                ControlPaint.DrawSizeGrip(e.Graphics, BackColor, ClientSize.Width - 16, ClientSize.Height - 16, 16, 16);
        }

        /// <summary>Places the panels left to right; Spring panels share the width left over.</summary>
        internal void ArrangePanels()
        {
            int grip = sizingGrip ? 16 : 0;
            int fixedWidth = 0, springs = 0;
            foreach (StatusPanel panel in panels)
            {
                if (panel.AutoSizing == StatusBarPanelAutoSize.Spring) springs++;
                else fixedWidth += panel.RequestedWidth + Gap;
            }
            int free = Math.Max(0, ClientSize.Width - grip - Gap - fixedWidth);
            int springWidth = springs > 0 ? Math.Max(0, free / springs - Gap) : 0;
            int x = Gap;
            int height = Math.Max(0, ClientSize.Height - 2 * Gap);
            foreach (StatusPanel panel in panels)
            {
                int width = panel.AutoSizing == StatusBarPanelAutoSize.Spring ? springWidth : panel.RequestedWidth;
                panel.SetBounds(x, Gap, width, height);
                x += width + Gap;
            }
        }
    }
}
