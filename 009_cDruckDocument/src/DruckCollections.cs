using System;
using System.Collections;

namespace cDruckDocument
{
	/// Objekte einer Druckzone
	[Serializable]
	public class DruckObjecte : CollectionBase
	{
		/// Neues Objekt anlegen, anhängen und zurückgeben
		public DruckObject AddNew()
		{
			DruckObject tObject = new DruckObject();
			List.Add(tObject);
			return tObject;
		}
	}

	/// Zonen eines Druckbereichs
	[Serializable]
	public class DruckZonen : CollectionBase
	{
		/// Neue Zone anlegen, anhängen und zurückgeben
		public DruckZone AddNew()
		{
			DruckZone tZone = new DruckZone();
			List.Add(tZone);
			return tZone;
		}
	}

	/// Bereiche eines Dokuments
	[Serializable]
	public class DruckBereiche : CollectionBase
	{
		/// Neuen Bereich anlegen, anhängen und zurückgeben
		public DruckBereich AddNew()
		{
			DruckBereich tBereich = new DruckBereich();
			List.Add(tBereich);
			return tBereich;
		}
	}
}
