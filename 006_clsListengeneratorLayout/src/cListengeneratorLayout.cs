/*
 * Holds a whole report layout: page margins, paper size and format, a description, an XML file
 * path, the top-level blocks and a list of guide-line positions. SaveState writes this object
 * graph, including all nested blocks and print objects, to a file with BinaryFormatter. LoadState
 * reads it back through LayoutBinder, which throws for any type outside a fixed set. DeleteBericht
 * removes blocks with a given BlockID from the top level and from inside list-type blocks, and
 * GetItem finds the next unprinted top-level block of a type, as ClsLayoutBlock.GetItem does for
 * children.
 */
using System;

namespace clsListengeneratorLayout
{
    /// <summary>
    /// BinaryFormatter.Serialize throws a SerializationException for a type without this attribute,
    /// so SaveState needs it here and on every type the layout holds.
    /// </summary>
    [Serializable]
    public class cListengeneratorLayout
    {
        int mMarginsLeft;
        int mMarginsRight;
        int mMarginsTop;
        int mMarginsBottom;
        int mPaperSizeHeight;
        int mPaperSizeWidth;
        PapierFormate mPapierFormat;
        string mBeschreibung;
        string mXMLDateiName;
        System.Collections.Generic.List<ClsLayoutBlock> mBlocks;
        /// <summary>
        /// Guide-line positions are kept as ints in the order they were added. AddHilfslinie
        /// appends without checking for duplicates or sorting.
        /// </summary>
        System.Collections.Generic.List<int> mHilflinien;

        #region Constructor

        public cListengeneratorLayout()
        {

            mMarginsLeft = 0;
            mMarginsRight = 0;
            mMarginsTop = 0;
            mMarginsBottom = 0;
            mPaperSizeHeight = 0;
            mPaperSizeWidth = 0;
            mPapierFormat = PapierFormate.A4;
            mBeschreibung = "";
            mXMLDateiName = "";
            mBlocks = new System.Collections.Generic.List<ClsLayoutBlock>();
            mHilflinien = new System.Collections.Generic.List<int>();
        }
        #endregion
        #region Methoden
        /// Block hinzufügen
        public void AddBlock( ClsLayoutBlock pObjekt)
        {
            // Adds the given instance as it is. Its Parent is not set, and adding the same block
            // twice puts it in the list twice.
            mBlocks.Add(pObjekt);
        }
        /// Neuen Block hinzufügen und Objekt zurückgeben
        public ClsLayoutBlock AddNewBlock()
        {
            // The returned block is the same instance held in the list, so configuring it
            // afterwards changes the layout.
            ClsLayoutBlock lcBlock = new ClsLayoutBlock();
            mBlocks.Add(lcBlock);
            return lcBlock;
        }

        /// Layout als Binär-File speichern
        public void SaveState( string Dateiname)
        {
            System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter;
            System.IO.FileStream stream = new System.IO.FileStream(Dateiname, System.IO.FileMode.OpenOrCreate);
            formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            // Serialize writes everything reachable from this object, so top-level blocks, their
            // children, parent links and print objects all go into the one file.
            formatter.Serialize(stream, this);
            stream.Close();
        }

        /// Löscht Berichte (rekursive Methode)
        public void DeleteBericht( int BlockID)
        {
            Löschobjekte(BlockID, mBlocks);
        }

        /// Löscht Berichte (rekursive Methode)
        private void Löschobjekte( int BlockID, System.Collections.Generic.List<ClsLayoutBlock> B)
        {
            // Matches are collected first and removed after the loop, because removing items from
            // a List while foreach walks it throws InvalidOperationException.
            System.Collections.ArrayList dummylist = new System.Collections.ArrayList() ;
            foreach ( ClsLayoutBlock item in B)
            {
                if (item.BlockID == BlockID)
                {
                    dummylist.Add(item);
                }
                // Recursion happens only into list-type blocks, and every matching block at a
                // level is removed. Example: the top level holds a Bericht with id 5 containing a
                // child with id 5, and a Seitenkopf with id 7 also containing a child with id 5.
                // DeleteBericht(5) removes the Bericht together with its child, but the
                // Seitenkopf's child stays.
                if (item.ListenTyp)
                {
                    Löschobjekte(BlockID, item.Blocks);
                }
            }
            foreach ( ClsLayoutBlock item in dummylist)
            {
                B.Remove(item);
            }
        }

        /// Layout als Binärfile laden
        public static cListengeneratorLayout LoadState(string Dateiname)
        {
            System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            System.IO.FileStream stream;

            cListengeneratorLayout lclLayout = new cListengeneratorLayout();
            formatter.Binder = new LayoutBinder();
            // FileMode.Open requires the file to exist; a missing file makes the constructor throw
            // FileNotFoundException before any deserialization starts.
            stream = new System.IO.FileStream(Dateiname, System.IO.FileMode.Open, System.IO.FileAccess.Read);
            // Deserialize rebuilds the graph without running any constructors. The cast throws
            // InvalidCastException if the file's root object is not a cListengeneratorLayout.
            lclLayout = (cListengeneratorLayout)formatter.Deserialize(stream);
            stream.Close();
            return lclLayout;
        }

        /// Lässt beim Laden nur die Typen zu, die ein gespeichertes Layout enthält
        private sealed class LayoutBinder : System.Runtime.Serialization.SerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                // Type.GetType returns null when the name cannot be resolved, and that case ends
                // in the same SerializationException as a type that is not allowed.
                Type t = Type.GetType(typeName + ", " + assemblyName);
                if (t == null || !Erlaubt(t))
                    throw new System.Runtime.Serialization.SerializationException("Typ nicht erlaubt: " + typeName);
                return t;
            }

            private static bool Erlaubt(Type t)
            {
                // Arrays are judged by their element type, so int[] or ClsLayoutBlock[] pass and
                // an array of any other type fails.
                if (t.IsArray)
                    return Erlaubt(t.GetElementType());
                if (t.Assembly == typeof(cListengeneratorLayout).Assembly || t.IsPrimitive || t.IsEnum
                    || t == typeof(string) || t == typeof(decimal) || t == typeof(DateTime) || t == typeof(System.Drawing.Color))
                    return true;
                // Any remaining type must come from the core library assembly and from
                // System.Collections or System.Collections.Generic, and each of its generic
                // arguments must pass as well. Example: List<ClsLayoutBlock> passes because
                // ClsLayoutBlock is in this assembly, while a Dictionary<string, T> passes only if
                // T does.
                if (t.Assembly != typeof(object).Assembly
                    || (t.Namespace != "System.Collections" && t.Namespace != "System.Collections.Generic"))
                    return false;
                foreach (Type a in t.GetGenericArguments())
                    if (!Erlaubt(a))
                        return false;
                return true;
            }
        }

        /// Hilfslinie hinzufügen
        public void AddHilfslinie( int Pos)
        {
            mHilflinien.Add(Pos);
        }

        /// Alle Hilfslinien löschen
        public void DeleteHilfslinie()
        {
            mHilflinien.Clear();
        }

        /// Einen bestimmten, noch nicht gedruckten Block finden
        public ClsLayoutBlock GetItem(ClsLayoutBlock.eBlocktypen Typ)
        {
            // Searches only the top-level blocks; nested blocks are reached through
            // ClsLayoutBlock.GetItem on their parent.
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
        #region Properties
        public System.Collections.Generic.List<int> Hilfslinien
        {
            get
            {
                return mHilflinien;
            }
        }
        public System.Collections.Generic.List<ClsLayoutBlock> Blocks
        {
            get
            {
                return mBlocks;
            }
        }
        /// Pfad zur KonfigXMLDatei
        public string XMLDateiName
        {
            get
            {
                return mXMLDateiName;
            }
            set
            {
                mXMLDateiName = value;
            }
        }
        public PapierFormate PapierFormat
        {
            get
            {
                return mPapierFormat;
            }
            set
            {
                mPapierFormat = value;
            }
        }

        public string Beschreibung
        {
            get
            {
                return mBeschreibung;
            }
            set
            {
                mBeschreibung = value;
            }
        }
        public int PaperSizeHeight
        {
            get
            {
                return mPaperSizeHeight;
            }
            set
            {
                mPaperSizeHeight = value;
            }
        }
        public int PaperSizeWidth
        {
            get
            {
                return mPaperSizeWidth;
            }
            set
            {
                mPaperSizeWidth = value;
            }
        }
        public int MarginsLeft
        {
            get
            {
                return mMarginsLeft;
            }
            set
            {
                mMarginsLeft = value;
            }
        }
        public int MarginsRight
        {
            get
            {
                return mMarginsRight;
            }
            set
            {
                mMarginsRight = value;
            }
        }
        public int MarginsTop
        {
            get
            {
                return mMarginsTop;
            }
            set
            {
                mMarginsTop = value;
            }
        }

        public int MarginsBottom
        {
            get
            {
                return mMarginsBottom;
            }
            set
            {
                mMarginsBottom = value;
            }
        }

        #endregion
        #region Enums
        /// <summary>
        /// The values are A4 = 0, LetterUS = 1 and Costumer = 2. Nothing here sets PaperSizeHeight
        /// or PaperSizeWidth from the format, so the two are kept independently.
        /// </summary>
        public enum PapierFormate
        {
            A4,
            LetterUS,
            Costumer
        }
        #endregion
    }
}
