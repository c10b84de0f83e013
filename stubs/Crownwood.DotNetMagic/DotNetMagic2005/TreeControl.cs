// Stand-in for Crownwood.DotNetMagic2005.Controls.TreeControl, Node and their event arguments, the
// tree control of an outside UI control library that 004_Zennoza uses (the project, maps and
// content trees of frmExplorer and others). A TreeControl is a TreeView whose nodes are Nodes with a
// Key; it shows check boxes when its CheckStates or a node's CheckStates asks for them, keeps a
// multiple selection (SelectedNodes: Ctrl+click adds or removes a node, Shift+click takes the range
// between two nodes of one level) and raises the After*/Node* events with the TreeControl as sender.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Crownwood.DotNetMagic2005.Controls
{
    /// <summary>Whether the tree shows check boxes.</summary>
    public enum CheckStates
    {
        None = 0,
        TwoStateCheck = 1,
        Enabled = 2
    }

    /// <summary>Check box kind of one node.</summary>
    public enum NodeCheckStates
    {
        None = 0,
        TwoStateCheck = 1,
        Tristate = 2
    }

    /// <summary>Border drawn around the tree.</summary>
    public enum TreeBorderStyle
    {
        Solid = 0,
        FixedSingle = 1,
        FixedSingle3D = 2,
        Ridge = 3
    }

    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(Node node)
        {
            Node = node;
        }

        public Node Node { get; }
    }

    /// <summary>Sent before a node is dragged; Cancel stops the drag.</summary>
    public class StartDragEventArgs : EventArgs
    {
        public StartDragEventArgs(Node node)
        {
            Node = node;
        }

        public Node Node { get; }
        public bool Cancel { get; set; }
    }

    public delegate void NodeEventHandler(TreeControl tc, NodeEventArgs e);
    public delegate void StartDragEventHandler(TreeControl tc, StartDragEventArgs e);
    public delegate void NodeDragDropEventHandler(TreeControl tc, Node node, DragEventArgs e);

    /// <summary>A tree node with a Key, an Image and a tooltip.</summary>
    public class Node : TreeNode
    {
        private NodeCollection nodes;
        private Image image;
        private bool visible = true;
        private NodeCheckStates checkStates = NodeCheckStates.None;

        public Node() { }

        public Node(string text) : base(text) { }

        /// <summary>The name by which TreeControl.GetNodeFromKey finds the node.</summary>
        public string Key
        {
            get { return Name; }
            set { Name = value; }
        }

        public string Tooltip
        {
            get { return ToolTipText; }
            set { ToolTipText = value; }
        }

        /// <summary>A node that asks for a check box makes its tree show check boxes.</summary>
        public NodeCheckStates CheckStates
        {
            get { return checkStates; }
            set
            {
                checkStates = value;
                (TreeView as TreeControl)?.ApplyNode(this);
            }
        }

        /// <summary>A hidden node stays in its collection and is drawn greyed.</summary>
        public bool Visible
        {
            get { return visible; }
            set
            {
                if (visible == value) return;
                visible = value;
                ForeColor = value ? Color.Empty : SystemColors.GrayText;
            }
        }

        public bool Expanded
        {
            get { return IsExpanded; }
            set { if (value) Expand(); else Collapse(); }
        }

        public Image Image
        {
            get { return image; }
            set
            {
                image = value;
                (TreeView as TreeControl)?.ApplyImage(this);
            }
        }

        public new Node Parent
        {
            get { return base.Parent as Node; }
        }

        public new NodeCollection Nodes
        {
            get { return nodes ?? (nodes = new NodeCollection(base.Nodes)); }
        }

        /// <summary>Makes this the only selected node of its tree.</summary>
        public void Select()
        {
            (TreeView as TreeControl)?.SelectSingle(this);
        }

        /// <summary>A copy of the node and its sub-nodes, not in any tree.</summary>
        public override object Clone()
        {
            var copy = (Node)Activator.CreateInstance(GetType());
            copy.Text = Text;
            copy.Key = Key;
            copy.Tag = Tag;
            copy.Tooltip = Tooltip;
            copy.Checked = Checked;
            copy.CheckStates = CheckStates;
            copy.ForeColor = ForeColor;
            copy.BackColor = BackColor;
            copy.NodeFont = NodeFont;
            copy.image = image;
            copy.visible = visible;
            foreach (Node child in Nodes) copy.Nodes.Add((Node)child.Clone());
            return copy;
        }

        /// <summary>Takes the node out of its tree.</summary>
        public void Dispose()
        {
            var tree = TreeView as TreeControl;
            if (tree != null || base.Parent != null) Remove();
            tree?.Forget(this);
        }
    }

    /// <summary>The sub-nodes of a tree or a node.</summary>
    public class NodeCollection : IEnumerable
    {
        private readonly TreeNodeCollection inner;

        internal NodeCollection(TreeNodeCollection inner)
        {
            this.inner = inner;
        }

        public int Count
        {
            get { return inner.Count; }
        }

        public Node this[int index]
        {
            get { return (Node)inner[index]; }
        }

        public int Add(Node node)
        {
            int index = inner.Add(node);
            (node.TreeView as TreeControl)?.ApplyNodes(node);
            return index;
        }

        public void Remove(Node node)
        {
            if (node == null) return;
            var tree = node.TreeView as TreeControl;
            inner.Remove(node);
            tree?.Forget(node);
        }

        public void Clear()
        {
            var removed = new List<Node>();
            foreach (Node node in inner) removed.Add(node);
            foreach (var node in removed) Remove(node);
        }

        internal int IndexOf(Node node)
        {
            return inner.IndexOf(node);
        }

        public IEnumerator GetEnumerator()
        {
            return inner.GetEnumerator();
        }
    }

    /// <summary>The selected nodes of a tree, in the order they were selected.</summary>
    public class NodeList : IEnumerable
    {
        internal readonly List<Node> Items = new List<Node>();

        public int Count
        {
            get { return Items.Count; }
        }

        public Node this[int index]
        {
            get { return Items[index]; }
        }

        internal bool Contains(Node node)
        {
            return Items.Contains(node);
        }

        public IEnumerator GetEnumerator()
        {
            return Items.ToArray().GetEnumerator();
        }
    }

    /// <summary>A tree of Nodes with check boxes, multiple selection and node drag and drop.</summary>
    public class TreeControl : TreeView
    {
        private NodeCollection nodes;
        private readonly NodeList selected = new NodeList();
        private Node anchor;
        private CheckStates checkStates = CheckStates.None;
        private TreeBorderStyle borderStyle = TreeBorderStyle.FixedSingle3D;
        private ImageList images;
        private bool nodesAskForChecks;
        private readonly Dictionary<Image, int> imageIndex = new Dictionary<Image, int>();
        private static readonly Color SelectionBackColor = Color.FromArgb(153, 201, 239);

        public new event NodeEventHandler AfterCheck;
        public new event NodeEventHandler AfterCollapse;
        public new event NodeEventHandler AfterExpand;
        public event EventHandler AfterSelectionChanged;
        public event StartDragEventHandler NodeDrag;
        public event NodeDragDropEventHandler NodeDragOver;
        public event NodeDragDropEventHandler NodeDragDrop;

        public TreeControl()
        {
            HideSelection = false;
            ShowNodeToolTips = true;
        }

        public new NodeCollection Nodes
        {
            get { return nodes ?? (nodes = new NodeCollection(base.Nodes)); }
        }

        public NodeList SelectedNodes
        {
            get { return selected; }
        }

        /// <summary>The first selected node; setting it selects that node alone (Nothing: none).</summary>
        public new Node SelectedNode
        {
            get { return selected.Count > 0 ? selected[0] : null; }
            set
            {
                if (value == null) DeselectAll();
                else SelectSingle(value);
            }
        }

        /// <summary>The node that has the keyboard focus.</summary>
        public Node FocusNode
        {
            get { return base.SelectedNode as Node; }
            set { base.SelectedNode = value; }
        }

        /// <summary>When True, a Ctrl or Shift click adds only nodes of the level already selected.</summary>
        public bool SelectSameLevel { get; set; }
        public bool AutoEdit { get; set; }
        public Color BorderColor { get; set; }
        public Color HotBackColor { get; set; }
        public Color HotForeColor { get; set; }
        public Color SelectedNoFocusBackColor { get; set; }

        public new TreeBorderStyle BorderStyle
        {
            get { return borderStyle; }
            set
            {
                borderStyle = value;
                base.BorderStyle = value == TreeBorderStyle.FixedSingle3D || value == TreeBorderStyle.Ridge
                    ? System.Windows.Forms.BorderStyle.Fixed3D : System.Windows.Forms.BorderStyle.FixedSingle;
            }
        }

        /// <summary>Any value but None shows check boxes; with None only a tree whose nodes ask for them shows them.</summary>
        public CheckStates CheckStates
        {
            get { return checkStates; }
            set
            {
                checkStates = value;
                CheckBoxes = value != CheckStates.None || nodesAskForChecks;
            }
        }

        /// <summary>Finds a node of the tree by its Key, at any depth.</summary>
        public Node GetNodeFromKey(string key)
        {
            return FindByKey(base.Nodes, key);
        }

        private static Node FindByKey(TreeNodeCollection list, string key)
        {
            foreach (TreeNode child in list)
            {
                if (child is Node node && node.Key == key) return node;
                var found = FindByKey(child.Nodes, key);
                if (found != null) return found;
            }
            return null;
        }

        /// <summary>Expands the node's parents and scrolls it into view.</summary>
        public void EnsureDisplayed(Node node)
        {
            node?.EnsureVisible();
        }

        public void DeselectAll()
        {
            if (selected.Count == 0) return;
            foreach (var node in selected.Items) MarkSelected(node, false);
            selected.Items.Clear();
            OnAfterSelectionChanged(EventArgs.Empty);
        }

        internal void SelectSingle(Node node)
        {
            if (selected.Count == 1 && selected[0] == node) return;
            foreach (var old in selected.Items) MarkSelected(old, false);
            selected.Items.Clear();
            selected.Items.Add(node);
            MarkSelected(node, true);
            anchor = node;
            base.SelectedNode = node;
            OnAfterSelectionChanged(EventArgs.Empty);
        }

        /// <summary>A node taken out of the tree leaves the selection.</summary>
        internal void Forget(Node node)
        {
            bool changed = false;
            foreach (var gone in selected.Items.ToArray())
            {
                if (gone == node || IsDescendant(gone, node))
                {
                    MarkSelected(gone, false);
                    selected.Items.Remove(gone);
                    changed = true;
                }
            }
            if (anchor != null && (anchor == node || IsDescendant(anchor, node))) anchor = null;
            if (changed) OnAfterSelectionChanged(EventArgs.Empty);
        }

        private static bool IsDescendant(TreeNode node, TreeNode ancestor)
        {
            for (var p = node.Parent; p != null; p = p.Parent) if (p == ancestor) return true;
            return false;
        }

        private void MarkSelected(Node node, bool isSelected)
        {
            node.BackColor = isSelected ? SelectionBackColor : Color.Empty;
        }

        protected virtual void OnAfterSelectionChanged(EventArgs e)
        {
            AfterSelectionChanged?.Invoke(this, e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            var node = GetNodeAt(e.X, e.Y) as Node;
            var hit = HitTest(e.X, e.Y);
            bool onCheckBox = hit.Location == TreeViewHitTestLocations.StateImage;
            bool onPlusMinus = hit.Location == TreeViewHitTestLocations.PlusMinus;
            if (node != null && !onCheckBox && !onPlusMinus)
            {
                if ((ModifierKeys & Keys.Control) == Keys.Control) ToggleSelected(node);
                else if ((ModifierKeys & Keys.Shift) == Keys.Shift && anchor != null) SelectRange(anchor, node);
                else if (e.Button == MouseButtons.Left || !selected.Contains(node)) SelectSingle(node);
            }
            base.OnMouseDown(e);
        }

        private bool SameLevelAsSelection(Node node)
        {
            if (!SelectSameLevel || selected.Count == 0) return true;
            return selected[0].Level == node.Level;
        }

        private void ToggleSelected(Node node)
        {
            if (selected.Contains(node))
            {
                selected.Items.Remove(node);
                MarkSelected(node, false);
            }
            else
            {
                if (!SameLevelAsSelection(node))
                {
                    SelectSingle(node);
                    return;
                }
                selected.Items.Add(node);
                MarkSelected(node, true);
            }
            anchor = node;
            OnAfterSelectionChanged(EventArgs.Empty);
        }

        private void SelectRange(Node from, Node to)
        {
            if (from.Parent != to.Parent)
            {
                SelectSingle(to);
                return;
            }
            var siblings = from.Parent != null ? from.Parent.Nodes : Nodes;
            int a = siblings.IndexOf(from), b = siblings.IndexOf(to);
            foreach (var old in selected.Items) MarkSelected(old, false);
            selected.Items.Clear();
            for (int i = Math.Min(a, b); i <= Math.Max(a, b); i++)
            {
                selected.Items.Add(siblings[i]);
                MarkSelected(siblings[i], true);
            }
            OnAfterSelectionChanged(EventArgs.Empty);
        }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            base.OnAfterSelect(e);
            // Keyboard moves select the node alone, as a plain click does.
            if ((e.Action == TreeViewAction.ByKeyboard) && e.Node is Node node) SelectSingle(node);
        }

        protected override void OnAfterCheck(TreeViewEventArgs e)
        {
            base.OnAfterCheck(e);
            AfterCheck?.Invoke(this, new NodeEventArgs(e.Node as Node));
        }

        protected override void OnAfterCollapse(TreeViewEventArgs e)
        {
            base.OnAfterCollapse(e);
            AfterCollapse?.Invoke(this, new NodeEventArgs(e.Node as Node));
        }

        protected override void OnAfterExpand(TreeViewEventArgs e)
        {
            base.OnAfterExpand(e);
            AfterExpand?.Invoke(this, new NodeEventArgs(e.Node as Node));
        }

        protected override void OnItemDrag(ItemDragEventArgs e)
        {
            base.OnItemDrag(e);
            var args = new StartDragEventArgs(e.Item as Node);
            NodeDrag?.Invoke(this, args);
            if (args.Cancel || args.Node == null) return;
            if (!selected.Contains(args.Node)) SelectSingle(args.Node);
            DoDragDrop(args.Node, DragDropEffects.Copy | DragDropEffects.Move);
        }

        protected override void OnDragOver(DragEventArgs e)
        {
            base.OnDragOver(e);
            var node = NodeAtScreen(e.X, e.Y);
            if (node != null) base.SelectedNode = node;
            NodeDragOver?.Invoke(this, node, e);
        }

        protected override void OnDragDrop(DragEventArgs e)
        {
            base.OnDragDrop(e);
            NodeDragDrop?.Invoke(this, NodeAtScreen(e.X, e.Y), e);
        }

        private Node NodeAtScreen(int x, int y)
        {
            var p = PointToClient(new Point(x, y));
            return GetNodeAt(p.X, p.Y) as Node;
        }

        /// <summary>Shows the images and check boxes of a node just added and of its sub-nodes.</summary>
        internal void ApplyNodes(Node node)
        {
            ApplyNode(node);
            foreach (Node child in node.Nodes) ApplyNodes(child);
        }

        internal void ApplyNode(Node node)
        {
            ApplyImage(node);
            if (node.CheckStates != NodeCheckStates.None && !nodesAskForChecks)
            {
                nodesAskForChecks = true;
                CheckBoxes = true;
            }
        }

        internal void ApplyImage(Node node)
        {
            if (node.Image == null)
            {
                if (images != null) node.ImageIndex = node.SelectedImageIndex = 0;
                return;
            }
            if (images == null)
            {
                images = new ImageList { ColorDepth = ColorDepth.Depth32Bit, ImageSize = new Size(16, 16) };
                images.Images.Add(new Bitmap(16, 16));
                ImageList = images;
                ImageIndex = SelectedImageIndex = 0;
            }
            if (!imageIndex.TryGetValue(node.Image, out int index))
            {
                // The list keeps its own copy: the program may dispose its image while the list still draws it.
                images.Images.Add(new Bitmap(node.Image));
                index = images.Images.Count - 1;
                imageIndex.Add(node.Image, index);
            }
            node.ImageIndex = node.SelectedImageIndex = index;
        }
    }
}
