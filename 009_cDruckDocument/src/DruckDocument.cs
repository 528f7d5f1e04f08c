/*
 * Describes a printable layout as a serializable tree. A DruckDocument holds paper size, margins
 * and a collection of DruckBereich bands; each band holds DruckZone areas, and each zone holds
 * DruckObject elements placed by fractions of their parent. All four classes are marked
 * [Serializable], so SaveState writes the whole tree with BinaryFormatter in one call and
 * LoadState reads it back. While reading, a nested binder checks every type named in the stream
 * and fails the load unless the type is one of this assembly's types, a simple value type, Color
 * or a core collection type.
 */
using System;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;

namespace cDruckDocument
{
	/// <summary>
	/// One printable element, such as a text or a picture, placed inside a zone. Its Relativ values
	/// are fractions of the zone, so a RelativLeft of 0.5 starts it at the zone's horizontal middle
	/// whatever size the zone has.
	/// </summary>
	[Serializable]
	public class DruckObject  
	{
		#region CONSTRUCTORS
		/// <summary>
		/// Sets starting values so a new object can be used without null checks on its strings:
		/// empty text and picture name, black colors, line width 1, and the regular style at font
		/// size 10.
		/// </summary>
		public DruckObject()
		{
			mDruckObjectTyp = 0;
			mRelativLeft = 0;
			mRelativTop = 0;
			mRelativHeight = 0;
			mRelativWidth = 0;
			mRelativFontSize = 0;
			mText = "";
			mPictureName = "";
			mProportion= 0;
			mProportionBehalten = false;
			mLinienBreite = 1;
			mFontName = "Microsoft Sans Serif";
			mFontSize = 10;
			// The style is kept as an int cast from the System.Drawing enum, whose flags combine,
			// so Bold (1) plus Italic (2) is stored as 3 and casts back to both.
			mFontStyle = (int)System.Drawing.FontStyle.Regular;
			mForeColor = Color.Black;
			mLinienFarbe = Color.Black;
			mZonenTyp = 0;
			mTextAlign = 0;
			mStretch = false;
			mTop = 0;
			mHeight = 0;
		}
		#endregion

		#region PUBLIC_PROPERTIES
		public int Height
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
		public int Top
		{
			get
			{
				return mTop;
			}
			set
			{
				mTop = value;
			}
		}

		public string PictureName
		{
			get
			{
				return mPictureName;
			}
			set
			{
				mPictureName = value;
			}
		}
		public int ZonenTyp
		{
			get
			{
				return mZonenTyp;
			}
			set
			{
				mZonenTyp = value;
			}
		}
		public Color Linienfarbe
		{
			get
			{
				return mLinienFarbe;
			}
			set
			{
				mLinienFarbe = value;
			}
		}
		public Color ForeColor
		{
			get
			{
				return mForeColor;
			}
			set
			{
				mForeColor = value;
			}
		}
		public int FontStyle
		{
			get
			{
				return mFontStyle;
			}
			set
			{
				mFontStyle = value;
			}
		}
		public float FontSize
		{
			get
			{
				return mFontSize;
			}
			set
			{
				mFontSize = value;
			}
		}
		public string FontName
		{
			get
			{
				return mFontName;
			}
			set
			{
				mFontName = value;
			}
		}
		public bool Stretch
		{
			get
			{
				return mStretch;
			}
			set
			{
				mStretch = value;
			}
		}
		public int TextAlign
		{
			get
			{
				return mTextAlign;
			}
			set
			{
				mTextAlign = value;
			}
		}
		public int LinienBreite
		{
			get
			{
				return mLinienBreite;
			}
			set
			{
				mLinienBreite = value;
			}
		}
		public string Text
		{
			get
			{
				return mText;
			}
			set
			{
				mText = value;
			}
		}
		public bool ProportionBehalten
		{
			get
			{
				return mProportionBehalten;
			}
			set
			{
				mProportionBehalten = value;
			}
		}
		public float Proportion
		{
			get
			{
				return mProportion;
			}
			set
			{
				mProportion = value;
			}
		}
		public float RelativFontSize
		{
			get
			{
				return mRelativFontSize;
			}
			set
			{
				mRelativFontSize = value;
			}
		}
		public float RelativLeft
		{
			get
			{
				return mRelativLeft;
			}
			set
			{
				mRelativLeft = value;
			}
		}
		public float RelativTop
		{
			get
			{
				return mRelativTop;
			}
			set
			{
				mRelativTop = value;
			}
		}
		public float RelativHeight
		{
			get
			{
				return mRelativHeight;
			}
			set
			{
				mRelativHeight = value;
			}
		}
		public float RelativWidth
		{
			get
			{
				return mRelativWidth;
			}
			set
			{
				mRelativWidth = value;
			}
		}
		public int DruckObjectTyp
		{
			get
			{
				return mDruckObjectTyp;
			}
			set
			{
				mDruckObjectTyp = value;
			}
		}
		#endregion

		#region PROPERTY_VALUES
		//Position und Dimension
		// das alles wird relativ zur jeweiligen ZONE ermittelt
		//             0,0
		//             +-----------------------+
		//             |                       |
		//             |                       |
		//    +--------+                       +-------+
		//    | (0,0)                                  |
		//    |                     Zone               |
		//    |                                        |
		//    +--------+                       +-------+
		//             |                       |
		//             |                       |
		//             |                       |
		//             +-----------------------+
		//                                   1,1
		private float mRelativLeft; // X-Position
		private float mRelativTop;  // Y-Position 
		private float mRelativHeight; // Höhe
		private float mRelativWidth; // Breite
		private float mRelativFontSize; //Fontsize

		//Inhalte
		private string mText;
		private string mPictureName;
		//Eigenschaften
		private float mProportion;
		private bool mProportionBehalten;
		private int mLinienBreite;
		private string mFontName;
		private float mFontSize;
		private int mFontStyle;
		private Color mForeColor;
		private Color mLinienFarbe;
		private int mZonenTyp;
		private int mTextAlign;
		private bool mStretch;
		/// <summary>
		/// Top and Height are whole numbers kept beside the relative fractions, and nothing in this
		/// class derives one from the other, so changing a Relativ value does not update them.
		/// </summary>
		private int mTop;
		private int mHeight;
		
		/// <summary>
		/// A plain int with no range check; it is 0 after construction.
		/// </summary>
		private int mDruckObjectTyp;
		#endregion

	}
	/// <summary>
	/// A rectangular area inside a band. It is placed by fractions of the band in the same way a
	/// DruckObject is placed in its zone, and it has its own frame flag, background and element
	/// list.
	/// </summary>
	[Serializable]
	public class DruckZone
	{
		public DruckZone()
		{
			
			mRelativLeft = 0;
			mRelativTop = 0;
			mRelativHeight = 0;
			mRelativWidth = 0;
			mFrame=false;
			mBackColor = Color.White;
			mZonenTyp = 0;
			mTop = 0;
			mHeight =0;

			// The element collection is created here, so a new zone always has a non-null
			// MyDruckobjekte to add to.
			MyDruckobjekte = new DruckObjecte();
		}
		#region PUBLIC_PROPERTIES
		public int Height 
		{
			get
			{
				return mHeight;
			}
			set
			{
				mHeight=value;
			}
		}
		public int Top 
		{
			get
			{
				return mTop;
			}
			set
			{
				mTop=value;
			}
		}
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
		public int ZonenTyp
		{
			get
			{
				return mZonenTyp;
			}
			set
			{
				mZonenTyp = value;
			}
		}
		public bool FixeBreite
		{
			get
			{
				return mFixeBreite;
			}
			set
			{
				mFixeBreite = value;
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
		public float RelativLeft
		{
			get
			{
				return mRelativLeft;
			}
			set
			{
				mRelativLeft = value;
			}
		}
		public float RelativTop
		{
			get
			{
				return mRelativTop;
			}
			set
			{
				mRelativTop = value;
			}
		}
		public float RelativHeight
		{
			get
			{
				return mRelativHeight;
			}
			set
			{
				mRelativHeight = value;
			}
		}
		public float RelativWidth
		{
			get
			{
				return mRelativWidth;
			}
			set
			{
				mRelativWidth = value;
			}
		}
		#endregion
		//Position und Dimension
		// Relativ zum Bereich
		//             0,0
		//             +-----------------------+
		//             |                       |
		//             |                       |
		//    +--------+                       +-------+
		//    | (0,0)                                  |
		//    |                   Zonen                |
		//    |                                        |
		//    +--------+                       +-------+
		//             |                       |
		//             |                       |
		//             |                       |
		//             +-----------------------+
		//                                   1,1
		private float mRelativLeft; // X-Position
		private float mRelativTop;  // Y-Position 
		private float mRelativHeight; // Höhe
		private float mRelativWidth; // Breite

		//Eigenschaften
		private bool mFixeBreite;
		private bool mFrame;
		private Color mBackColor;
		private int mZonenTyp;
		/// <summary>
		/// The constructor does not set this field, so Picture stays null until assigned, unlike
		/// DruckObject.PictureName, which starts empty.
		/// </summary>
		private string mPicture;
		private int mTop;
		private int mHeight;
		/// <summary>
		/// A public field rather than a property; it is serialized with the zone, so every type it
		/// holds must pass the binder when the document is loaded.
		/// </summary>
		public DruckObjecte MyDruckobjekte;

	}

	/// <summary>
	/// A horizontal band of a page, placed only vertically by RelativTop and RelativHeight; Seite
	/// and BereichsTyp are plain ints with no checking here.
	/// </summary>
	[Serializable]
	public class DruckBereich
	{
		
		public DruckBereich()
		{
			mSeite = 0;
			mRelativTop = 0;
			mRelativHeight = 0;
			mBereichsTyp = 0;
			mBackColor=Color.WhiteSmoke;
			mTop = 0;
			mHeight = 0;

			// As with the zone's element list, the zone collection is created up front, so a new
			// band never has it null.
			MyDruckZonen = new DruckZonen();
			
		}
		#region PUBLIC_PROPERTIES
		public int Height 
		{
			get
			{
				return mHeight;
			}
			set
			{
				mHeight=value;
			}
		}
		public int Top 
		{
			get
			{
				return mTop;
			}
			set
			{
				mTop=value;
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
		public float RelativHeight
		{
			get
			{
				return mRelativHeight;
			}
			set
			{
				mRelativHeight = value;
			}
		}
		public float RelativTop
		{
			get
			{
				return mRelativTop;
			}
			set
			{
				mRelativTop = value;
			}
		}
		public int Seite
		{
			get
			{
				return mSeite;
			}
			set
			{
				mSeite = value;
			}
		}
		public int BereichsTyp
		{
			get
			{
				return mBereichsTyp;
			}
			set
			{
				mBereichsTyp = value;
			}
		}
		#endregion
		
		//Position und Dimension
		// dokumentenabhängig und im festen Aufteilung
		// nur vertikal
		// 3 bereiche in einem Dokument
		//0,0 = 0,00                   +-----------------+
		//                               |  1 head         |
		//0,09 = 0,09 = height           +-----------------+
		//                               |                 |
		//                               |  2 body         |
		//0,81 = 0,09+top+height         +                 +
		//                               |                 |
		//0,90 = 0,81+height             +-----------------+
		//                               |  3 foot         |
		//1,00 = 0,09+height+top+height  +-----------------+
		
		private int mSeite;
		private float mRelativTop; // Y-Position 
		private float mRelativHeight; // Höhe

		//Eigenschaften
		private int mBereichsTyp;
		private Color mBackColor;

		private int mTop;
		private int mHeight;
		public DruckZonen  MyDruckZonen ;

	}
	
	/// <summary>
	/// Root of the tree and the unit that is saved and loaded; the paper and margin values it holds
	/// are in millimetres.
	/// </summary>
	[Serializable]
	public class DruckDocument
	{
		public DruckDocument()
		{
			// Paper size, margins and PapierFormat are not set here, so they start at 0 until they
			// are assigned.
			mDokumentenType=0;
			mBeschreibung = "";
			mNationenKuerzel = "";
			// Created here so a new document always has a band collection; like the other
			// collection fields, it is public and serialized with the document.
			MyDruckbereiche = new DruckBereiche();
		}
		#region PUBLIC_PROPERTIES
		public int PapierFormat
		{
			set 
			{
				mPapierFormat=value;
			}
			get
			{
				return mPapierFormat;
			}
		}
		public string Beschreibung
		{
			set 
			{
				mBeschreibung=value;
			}
			get
			{
				return mBeschreibung;
			}
		}
		public int DokumentenType
		{
			set 
			{
				mDokumentenType=value;
			}
			get
			{
				return mDokumentenType;
			}
		}
		public string NationenKuerzel
		{
			set 
			{
				mNationenKuerzel=value;
			}
			get
			{
				return mNationenKuerzel;
			}
		}
		public int PaperSizeHeight
		{
			set
			{
				mPaperSizeHeight=value;
			}
			get
			{
				return mPaperSizeHeight;
			}
		}
		public int PaperSizeWidth
		{
			set
			{
				mPaperSizeWidth = value;
			}
			
			get
			{
				return mPaperSizeWidth;
			}
		}
		public int MarginsLeft
		{
			set
			{
				mMarginsLeft=value;
			}
			get
			{
				return mMarginsLeft;
			}
		}
		public int MarginsRight
		{
			set
			{
				mMarginsRight=value;
			}
			get
			{
				return mMarginsRight;
			}
		}
		public int MarginsTop
		{
			set
			{
				mMarginsTop=value;
			}
			get
			{
				return mMarginsTop ;
			}
		}
		public int MarginsBottom
		{
			set
			{
				mMarginsBottom=value;
			}
			get
			{
				return mMarginsBottom;
			}
		}
		#endregion

		#region  PUBLIC_METHODS
	

		/// <summary>
		/// Serializes this document and everything reachable from its fields, including all bands,
		/// zones and objects, to the named file.
		/// </summary>
		public void SaveState(string Dateiname)
		{
			FileStream fs= new FileStream(Dateiname, FileMode.OpenOrCreate);
			BinaryFormatter bf = new BinaryFormatter(); 
			bf.Serialize(fs,this);
			fs.Close();
		}
	
		/// <summary>
		/// Reads back a document written by SaveState. The binder is assigned before Deserialize,
		/// so every type named in the file is checked first. An unknown or disallowed type makes
		/// Deserialize throw SerializationException, and no document is returned.
		/// </summary>
		public static DruckDocument LoadState(string Dateiname)
		{
			DruckDocument tDokument;
			BinaryFormatter bf = new BinaryFormatter();
			bf.Binder = new DruckBinder();
			tDokument = new DruckDocument();
			// FileMode.Open with read-only access means a missing file throws
			// FileNotFoundException instead of creating a new file.
			FileStream fs = new FileStream(Dateiname,FileMode.Open,FileAccess.Read); 
			tDokument =(DruckDocument)bf.Deserialize(fs);
			fs.Close();
			return tDokument;
		}
		#endregion

		/// <summary>
		/// Resolves each type name found in the stream and rejects any type outside the allow list,
		/// so only the document classes and the types of their fields can be built while loading.
		/// </summary>
		private sealed class DruckBinder : SerializationBinder
		{
			public override Type BindToType(string assemblyName, string typeName)
			{
				// Joins the type and assembly names into an assembly-qualified name; Type.GetType
				// returns null when that name cannot be resolved, and that case is treated the
				// same as a forbidden type.
				Type t = Type.GetType(typeName + ", " + assemblyName);
				if (t == null || !Erlaubt(t))
					throw new SerializationException("Typ nicht erlaubt: " + typeName);
				return t;
			}

			/// <summary>
			/// The allow rule, applied recursively. List&lt;DruckZone&gt; passes because List comes
			/// from the core library, sits in System.Collections.Generic, and its one argument
			/// belongs to this assembly. Dictionary&lt;string, Type&gt; fails because Type is in
			/// the namespace System, which is not a collection namespace.
			/// </summary>
			private static bool Erlaubt(Type t)
			{
				// An array is judged by its element type, so DruckObject[] and int[][] pass while
				// an array of a disallowed type does not.
				if (t.IsArray)
					return Erlaubt(t.GetElementType());
				// Color is listed by name because it lives in System.Drawing, outside both this
				// assembly and the core library.
				if (t.Assembly == typeof(DruckDocument).Assembly || t.IsPrimitive || t.IsEnum
					|| t == typeof(string) || t == typeof(decimal) || t == typeof(DateTime) || t == typeof(Color))
					return true;
				// Any other type must come from the same assembly as object and from one of the
				// two collection namespaces; a non-generic type there, such as ArrayList or
				// Hashtable, then passes because it has no generic arguments to check.
				if (t.Assembly != typeof(object).Assembly
					|| (t.Namespace != "System.Collections" && t.Namespace != "System.Collections.Generic"))
					return false;
				// Every generic argument must pass as well, so a collection cannot carry a
				// disallowed type inside it.
				foreach (Type a in t.GetGenericArguments())
					if (!Erlaubt(a))
						return false;
				return true;
			}
		}


		//Dokumentenart
		private int mDokumentenType;
		private string mBeschreibung;
		private string mNationenKuerzel;

		//Papiergröße in mm
		//Maße werden in mm angegeben
		private int mMarginsLeft;
		private int mMarginsRight;
		private int mMarginsTop;
		private int mMarginsBottom;
		private int mPaperSizeHeight;
		private int mPaperSizeWidth;
		private int mPapierFormat;
		//Documentenbereiche
		public DruckBereiche MyDruckbereiche;
		


	}
}
