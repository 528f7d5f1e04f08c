/*
 * Holds one node of a report layout tree: a block with a height, a type, its print objects, child
 * blocks and a back reference to its parent, plus fields for binding to tables and row counters
 * used while printing. Assigning Blocktyp also sets ListenTyp, and the deletion walk in
 * cListengeneratorLayout descends only into blocks where that flag is true. GetItem works with the
 * Bereitsgedruckt flag: if a caller marks each returned child as printed, the next call returns
 * the next unprinted child of the same type. The whole object, parent reference included, is
 * written and read by the binary save and load of cListengeneratorLayout.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

namespace clsListengeneratorLayout
{
    /// <summary>
    /// SaveState in cListengeneratorLayout writes every field through BinaryFormatter. The binder
    /// used when loading admits only this assembly's types, primitives, enums, string, decimal,
    /// DateTime, Color and System.Collections types built from those. A field of any other type
    /// would make LoadState throw for layouts saved with it.
    /// </summary>
    [Serializable]
    public class ClsLayoutBlock
    {
        // Daten, die zur aktuellen Ansicht gehören.
        float mHeight;
        /// <summary>
        /// The constructor does not set this field, so a new block holds the enum's zero value,
        /// Seitenbericht. ListenTyp is derived only when the Blocktyp setter runs, so a block must
        /// get its type through that property for ListenTyp to match it.
        /// </summary>
        eBlocktypen mBlocktyp;
        List<ClsLayoutPrintObjekt> mPrintObjekte;

        // Unterschiedliche Daten je nach Blocktyp
        bool mListenTyp;
        /// <summary>
        /// Child blocks, created empty in the constructor. Adding a child here does not set that
        /// child's Parent, since Parent changes only through its own setter.
        /// </summary>
        List<ClsLayoutBlock> mBlocks;
        int mBlockID;
        string mPicture;
        bool mNurErsteSeite;
        /// <summary>
        /// Stays null until it is assigned through Parent. BinaryFormatter keeps this back
        /// reference and the child list as one object graph, so a parent and its children come back
        /// linked after a save and load.
        /// </summary>
        ClsLayoutBlock mParent;

        // Listenbezogene Daten
        string mTabellenName;
        string mReferenzFeldEigeneTabelle;
        string mReferenzFeldFremdTabelle;
        string mFremdTabelle;
        bool mZusammenhalten;

        // Aus Kompatibilität
        Color mBackColor;
        bool mFrame;

        // DienstProperties
        bool mBereitsgedruckt;

        // Brauchts, damit berechnet werden kann, wie viele Block auf die Seite hinunter gezeichnet werden kann
        int mAnzahlZeilen;
        int mAktuelleZeile;
        bool mAktuelleZeileBeruecksichtigen;
        int mZeileStart = 0;

        // Prüfen, ob ein Block bereits verschoben wurde.
        bool mDoppelt;

        #region ListenLayout

        /// <summary>
        /// Sets every string to "" and both lists to empty instances, so a fresh block never
        /// returns null from those properties. Parent and Blocktyp keep their language defaults.
        /// </summary>
        public ClsLayoutBlock()
        {
            mHeight = 0;
            mPrintObjekte = new List<ClsLayoutPrintObjekt>();
            mListenTyp = false;
            mBlocks = new List<ClsLayoutBlock>();
            mBlockID = 0;
            mPicture = "";
            mNurErsteSeite = false;
            mTabellenName = "";
            mReferenzFeldEigeneTabelle = "";
            mReferenzFeldFremdTabelle = "";
            mFremdTabelle = "";
            mZusammenhalten = false;
            mBackColor = Color.White;
            mFrame = false;
            mBereitsgedruckt = false;
            mAnzahlZeilen = 0;
            mAktuelleZeile = 0;
            mAktuelleZeileBeruecksichtigen = false;
            mZeileStart = 0;
            mDoppelt = false;
        }

        // Einen bestimmten, noch nicht gedruckten Unterblock finden
        public ClsLayoutBlock GetItem(eBlocktypen Typ)
        {
            // Searches only the direct children, in list order, and returns the first one whose
            // type matches and whose Bereitsgedruckt is false. It returns null when no child
            // matches or the list is empty. Example: for the children Berichtskopf (printed),
            // Bericht, Berichtskopf, asking for Berichtskopf returns the third child and asking
            // for Bericht returns the second. Grandchildren are never examined.
            ClsLayoutBlock lcBlock = null;
            foreach ( ClsLayoutBlock item in mBlocks)
            {
                if (item.Blocktyp == Typ && item.Bereitsgedruckt == false)
                {
                    lcBlock = item;
                    break;
                }
            }
            return lcBlock;
        }
        #endregion
        #region LayoutDrucken
        /// <summary>
        /// GetItem reads this flag to skip blocks. Nothing in this class resets it, so a block
        /// marked true stays invisible to GetItem until a caller sets it back to false.
        /// </summary>
        public bool Bereitsgedruckt
        {
            get
            {
                return mBereitsgedruckt;
            }
            set
            {
                mBereitsgedruckt = value;
            }
        }
        public bool Frame
        {
            get
            {
                return mFrame;
            }
            set
            {
                mFrame = value;
            }
        }
        public Color BackColor
        {
            get
            {
                return mBackColor;
            }
            set
            {
                mBackColor = value;
            }
        }

        public string FremdTabelle
        {
            get
            {
                return mFremdTabelle;
            }
            set
            {
                mFremdTabelle = value;
            }
        }

        public bool Zusammenhalten
        {
            get
            {
                return mZusammenhalten;
            }
            set
            {
                mZusammenhalten = value;
            }
        }

        public string ReferenzFeldFremdTabelle
        {
            get
            {
                return mReferenzFeldFremdTabelle;
            }
            set
            {
                mReferenzFeldFremdTabelle = value;
            }
        }

        public string ReferenzFeldEigeneTabelle
        {
            get
            {
                return mReferenzFeldEigeneTabelle;
            }
            set
            {
                mReferenzFeldEigeneTabelle = value;
            }
        }
        /// Name der physikalischen oder temporären Tabelle, in der die Daten des aktuellen Blocks gespeichert sind
        public string TabellenName
        {
            get
            {
                return mTabellenName;
            }
            set
            {
                mTabellenName = value;
            }
        }
        /// Objekt des Elternblocks wenns verschachtelt ist
        public ClsLayoutBlock Parent
        {
            get
            {
                return mParent;
            }
            set
            {
                mParent = value;
            }
        }
        public bool NurErsteSeite
        {
            get
            {
                return mNurErsteSeite;
            }
            set
            {
                mNurErsteSeite = value;
            }
        }
        /// Pfad des Pictures für Seitenlisten
        public string Picture
        {
            get
            {
                return mPicture;
            }
            set
            {
                mPicture = value;
            }
        }
        /// BlockID kommt vom Aufrufendenprogramm
        public int BlockID
        {
            get
            {
                return mBlockID;
            }
            set
            {
                mBlockID = value;
            }
        }
        /// Gibt an,ob der  Block eine Liste ist
        public bool ListenTyp
        {
            get
            {
                return mListenTyp;
            }
        }
        /// Liste der Druckobjekte im Block.
        public List<ClsLayoutPrintObjekt> PrintObjekte
        {
            get
            {
                // Returns the list itself, not a copy, so items a caller adds or removes change
                // this block.
                return mPrintObjekte;
            }
        }
        /// Untergeordnete Blöcke im Layoutblock
        public List<ClsLayoutBlock> Blocks
        {
            get
            {
                return mBlocks;
            }
        }
        /// Blocktyp: 'Seitenbericht','Seitenkopf','Berichtskopf','Bericht','Berichtsfuss','Seitenfuss'
        public eBlocktypen Blocktyp
        {
            get
            {
                return mBlocktyp;
            }
            set
            {
                mBlocktyp = value;
                // The non-short-circuit | evaluates both comparisons and gives the same result as
                // || here. Only Bericht and Seitenbericht set ListenTyp to true, and so do their
                // aliases Table and BodyPage because they share the same values. Every other type
                // sets it back to false.
                if (mBlocktyp == eBlocktypen.Bericht | mBlocktyp == eBlocktypen.Seitenbericht)
                {
                    mListenTyp = true;
                }
                else
                {
                    mListenTyp = false;
                }
            }
        }
        /// Höhe des Blocks
        public float Height
        {
            get
            {
                return mHeight;
            }
            set
            {
                mHeight = value;
            }
        }
        /// liefert die Zeilenzahl des Druckobjekts (intern verwendet für Berichtsblock)
        public int AnzahlZeilen
        {
            get
            {
                return mAnzahlZeilen;
            }
            set
            {
                mAnzahlZeilen = value;
            }
        }
        /// liefert die aktuelle Zeile, die im Seitenbericht gedruckt wird
        public int AktuelleZeile
        {
            get
            {
                return mAktuelleZeile;
            }
            set
            {
                mAktuelleZeile = value;
            }
        }
        /// liefert die aktuelle Zeile, bei der im Seitenbericht zu zeichnen begonnen wird
        public int ZeileStart
        {
            get
            {
                return mZeileStart;
            }
            set
            {
                mZeileStart = value;
            }
        }

        public bool AktuelleZeileBeruecksichtigen
        {
            get
            {
                return mAktuelleZeileBeruecksichtigen;
            }
            set
            {
                mAktuelleZeileBeruecksichtigen = value;
            }
        }

        /// wird gegen Doubletten im Layout zu prüfen
        public bool Doppelt
        {
            get
            {
                return mDoppelt;
            }
            set
            {
                mDoppelt = value;
            }
        }
        #endregion
        #region enums
        public enum eBlocktypen
        {
            /// <summary>
            /// The members take the values 0 to 5 in this order, and the alias names below map onto
            /// the same numbers, so an alias compares equal to its German member. Reordering the
            /// members would change what the stored numbers in existing layout files mean.
            /// </summary>
            Seitenbericht,
            Seitenkopf,
            Berichtskopf,
            Bericht,
            Berichtsfuss,
            Seitenfuss,
            // die Namen, unter denen ResiGo dieselben Werte liest
            BodyPage = Seitenbericht, Header = Seitenkopf, TableHeader = Berichtskopf, Table = Bericht, TableFooter = Berichtsfuss, Footer = Seitenfuss
        }
        #endregion
    }
}
