using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace GrMenu
{
    public class grMenuItems : CollectionBase
    {
        public grMenuItems()
        {
            this.List.Clear();
        }
        /// <summary>
        /// Adds a Item to the MenuItems
        /// </summary>
        /// <param name="Itm">The Item you want to add</param>
        public void Add(grMenuItem Itm)
        {
            // Nothing stops the same entry, or null, from being added more than once, so it can
            // appear several times.
            List.Add(Itm);
        }
        /// <summary>
        /// Adds a new Item to the MenuItems
        /// </summary>
        /// <returns>the added Item</returns>
        public grMenuItem AddNew()
        {
            grMenuItem Itm = new grMenuItem();
            
            // The returned entry is the stored instance, so setting its Text, Picture or Height
            // afterwards changes the menu itself.
            List.Add(Itm);
            return Itm;
            
        }
        /// <summary>
        /// Removes a Item from the MenuItems
        /// </summary>
        /// <param name="Itm">The Item you want to remove</param>
        public void Remove(grMenuItem Itm)
        {
            // The entry is found by reference. If it is not in the list, CollectionBase throws
            // ArgumentException. Only the first match is removed when the same entry was added
            // twice.
            List.Remove(Itm);
            
        }
        /// <summary>
        /// Returns a item from the MenuItems
        /// </summary>
        /// <param name="index">The index of the item you want to get</param>
        internal grMenuItem this[int index]
        {
            get
            {
                // Only code inside this assembly can read entries by position; an index outside
                // 0..Count-1 throws ArgumentOutOfRangeException.
                return (grMenuItem)List[index];
            }
        }

    }
    public class grMenuItem
    {
        private string mText;
        private Bitmap mPicture;
        private object mTag;
        public object Tag
        {
            get { return mTag; }
            set { mTag = value; }
        }
        private int mHeight;
        /// <summary>
        /// The Height of the menu Item
        /// </summary>
        public int Height
        {
            get { return mHeight; }
            set { mHeight = value; }
        }
        private grMenuItems mMenuItems;
        /// <summary>
        /// The sub menuitems
        /// </summary>
        public grMenuItems MenuItems
        {
            get { return mMenuItems; }
            set { mMenuItems = value; }
        }
        private bool mExpand;
        /// <summary>
        /// is the item expanded?
        /// </summary>
        public bool Expand
        {
            get { return mExpand; }
            set { mExpand = value; }
        }
        /// <summary>
        /// The picture of the menu item
        /// </summary>
        public Bitmap Picture
        {
            get { return mPicture; }
            set { mPicture = value; }
        }
        /// <summary>
        /// The displayed Text of the menu item
        /// </summary>
        public string Text
        {
            get { return mText; }
            set { mText = value; }
        }
        public grMenuItem()
        {
            mText = "";
            mPicture = null;
            // Entries are 40 high unless the caller sets another Height.
            mHeight = 40;
            // Every new entry starts with an empty child list, so MenuItems is not null unless a
            // caller assigns null.
            mMenuItems = new grMenuItems();
            // Entries start collapsed, so their children stay hidden until Expand is set.
            mExpand = false;
        }
    }
    /// <summary>
    /// Saves informations about the rect of the element
    /// </summary>
    public class iItems : CollectionBase
    {
        public iItems()
        {
            this.List.Clear();
        }
        /// <summary>
        /// Adds a Item to the MenuItems
        /// </summary>
        /// <param name="Itm">The Item you want to add</param>
        public void Add(InnerItem Itm)
        {
            List.Add(Itm);
        }

    }
    public class InnerItem
    {
        private Rectangle mrec;
        private grMenuItem mItm;
        private int mHeight;
        private int mEbene;
        public int Height
        {
            get { return mHeight; }
            set { mHeight = value; }
        }
        public int Ebene
        {
            get { return mEbene; }
            set { mEbene = value; }
        }
        public Rectangle rec
        {
            get { return mrec; }
            set { mrec = value; }
        }
        public grMenuItem Itm
        {
            get { return mItm; }
            set { mItm = value; }
        }
        /// <summary>
        /// rec starts as Rectangle.Empty and Itm as null until the caller fills them in.
        /// </summary>
        public InnerItem()
        {
            mItm = null;
            mHeight = 0;
            mEbene = 0;
            
        }
    }
    
}
