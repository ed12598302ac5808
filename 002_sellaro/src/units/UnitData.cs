using System;
using System.Collections;
using sellaro.exception;
namespace sellaro.units
{
	/// <summary>
	/// This is a class that loads the unit data into a cache. By default the data
	/// is read from an XML file.
	/// </summary>
	public class UnitData
	{
		/// <summary>
		/// Whether data is loaded or not
		/// </summary>
		virtual public bool DataLoaded
		{
			get
			{
				return bIsDataLoaded;
			}
			
		}

		/// <summary>
		/// Number of units in the cache
		/// </summary>
		virtual protected internal int Count
		{
			get
			{
				return m_objHashID.Count;
			}
			
		}

		/// <summary>
		/// Set the media from which the data is loaded
		/// </summary>
		virtual protected internal int DataMedia
		{
			// Setting the media nulls the static caches, so every lookup fails until the data is
			// loaded again.
			set
			{
				unLoad();
				m_intMediaType = value;
			}
			
		}
		/// <summary>
		/// The object invariants which represent a hashtable with all the units
		/// The key is the entity ID followed by the unit ID
		/// </summary>
		private static System.Collections.Hashtable m_objHashID = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable(100, (float) 0.1));
		/// <summary>
		/// Entity ids in file order; a file loaded twice adds every id twice, since nothing clears
		/// this list.
		/// </summary>
		protected internal static ArrayList vcEntities = ArrayList.Synchronized(new ArrayList(3));
		private Unit m_objUnit;
		private System.String m_strHashKey = "";
		
		#region VARIABLES
		private int m_intMediaType = XML;
		private int m_intEntityID = -1;
		/// <summary>
		/// Largest number of units found under one entity. Lookups try unit ids 1 to this value, so
		/// a unit whose id is above it is never found.
		/// </summary>
		private static int intMaxUnitID = - 1;
		private static bool bIsDataLoaded = false;

		protected internal int entityCount;
		private int m_intUnitCount;
		#endregion
		/// <summary>
		/// The media from which the unit data can be loaded
		/// </summary>

		public static int ORACLE = 1;
		public static int XML = 2;
		public static int SQL_SERVER = 3;
		public static int MS_ACCESS = 4;
		/// <summary>
		/// load the data from specified media that has been set
		/// </summary>
		protected internal virtual void  loadDataFromMedia()
		{
			// Oracle (1) is accepted but loads nothing; an unknown media value throws
			// DataException.
			switch (m_intMediaType)
			{
				
				case 2: 
					fillHashTableXML();
					break;
				
				case 3: 
					fillHashTableSQL_Server();
					break;
				
				case 4: 
					fillHashTableAccess();
					break;
				
				default: 
					throw new DataException("Could not find the specified Media.");
				
				case 1: 
					break;
				}
		}
		
		/// <summary>
		/// Loading from the MS Access database is not available; this method does nothing.
		/// </summary>
		protected internal virtual void  fillHashTableAccess()
		{
		}
		
		/// <summary>
		/// Loading from the SQLServer database is not available; this method does nothing.
		/// </summary>
		protected internal virtual void  fillHashTableSQL_Server()
		{
		}
		
		/// <summary>
		/// cleans up the hash table by making assigning the values to null
		/// </summary>
		protected internal virtual void  unLoad()
		{
			vcEntities = null;
			m_objHashID = null;
		}
		
		/// <summary>
		/// this method returns the unit object based on an entity and a unit
		/// </summary>
		/// <param name="intEntityID">entity of a element to get a unit</param>
		/// <param name="intUnitID">unit of an element to be got</param>
		/// <returns>Unit object if found else exception</returns>
		protected internal virtual Unit items(int intEntityID, int intUnitID)
		{
			// The key is just the two numbers joined together, so pairs can collide. Example:
			// entity 1 with unit 23 and entity 12 with unit 3 both give "123".
			String strHashKey = "" + intEntityID + "" + intUnitID;
			Unit returnValue = (Unit) m_objHashID[strHashKey];
			if (returnValue == null)
			{
				throw new sellaro.exception.DataException("Entity ID-" + intEntityID + " and Unit ID-" + intUnitID + " combination does not exist in the database.");
			}
			else
				return returnValue;
		}

		/// <summary>
		/// For a given entity, return the SI default unit id
		/// </summary>
		/// <param name="intEntityID">The entity for which the SI default unit is required</param>
		/// <returns>The unit ID of the SI default unit</returns>
		protected internal virtual int getSIunitID(int intEntityID)
		{
			for (int i = 1; i <= intMaxUnitID; i++)
			{
				String strHashKey = "" + intEntityID + "" + i;
				Unit objUnit = (Unit) m_objHashID[strHashKey];
				if (objUnit != null)
				{
					if (objUnit.SI_Default == 1)
						return objUnit.UnitID;
				}
			}
			throw new sellaro.exception.DataException("There are no SI Default set for the Entity-" + intEntityID + ". Please contact your DBA.");
		}
		
		/// <summary>
		/// this method returns all the units of a particular entity
		/// </summary>
		/// <param name="intEntityID">entity for which to list units</param>
		/// <returns>the units of the entity</returns>
		protected internal virtual ArrayList allItems(int intEntityID)
		{
			
			//Declarations
			ArrayList vcReturn = ArrayList.Synchronized(new ArrayList(10));
			
			for (int i = 1; i <= intMaxUnitID; i++)
			{
				String strHashKey = "" + intEntityID + "" + i;
				Object obj = m_objHashID[strHashKey];
				
				if (obj != null)
				{
					// This EntityID check drops a different entity's unit that shares the same
					// joined key.
					if (((Unit) obj).EntityID == intEntityID)
					{
						vcReturn.Add(obj);
					}
				}
			}
			
			return vcReturn;
		}

		/// <summary>
		/// Obtains a list of units pertaining to a particular entity which is a subset of the total number of units.
		/// The subset is obtained by comparing against a constant passed as parameter.
		/// </summary>
		/// <param name="intEntityID">The Entity ID to be handled</param>
		/// <param name="strSystem">The system to be compared against</param>
		/// <returns>The units of the entity present in the given unit system</returns>
		protected internal virtual ArrayList allItems(int intEntityID, System.String strSystem)
		{
			//Declarations
			ArrayList vcReturn = ArrayList.Synchronized(new ArrayList(10));
			
			for (int i = 1; i <= intMaxUnitID; i++)
			{
				System.String strHashKey = "" + intEntityID + "" + i;
				System.Object obj = m_objHashID[strHashKey];
				
				if (obj != null)
				{
					if (((Unit) obj).EntityID == intEntityID)
					{
						// Unit_System "000" marks a unit offered in every system. A null
						// Unit_System throws here.
						if ((((Unit) obj).Unit_System.Equals(strSystem)) || (((Unit) obj).Unit_System.Equals("000")))
							vcReturn.Add(obj);
					}
				}
			}
			
			return vcReturn;
		}
		
		/// <summary>
		/// this is the main method, which loads the unit data from XML and
		/// writes every unit to the console
		/// </summary>
		/// <param name="args">command line arguments (not used)</param>
		[STAThread]
		public static void  Main(System.String[] args)
		{
			UnitData ud = new UnitData();
			
			ud.fillHashTableXML();
			
			System.Collections.IEnumerator iter = new SupportClass.HashSetSupport(m_objHashID).GetEnumerator();
			while (iter.MoveNext())
			{
				Unit u = (Unit) m_objHashID[iter.Current];
				System.Console.Out.WriteLine(iter.Current + " " + u.UnitName + " " + u.Conversion);
			}
		}
		
		/// <summary>
		/// Fill the xml in the hash table to create a XML hash object
		/// Here an XML file is read from the file system into the object
		/// memory and then parsed to fill the hash table
		/// filling it with data.The Database is a file in the file system of the server
		/// the URL is to the file system directly
		/// </summary>
		protected internal virtual void  fillHashTableXML()
		{
			System.String filepath = System.AppDomain.CurrentDomain.BaseDirectory.ToString() + "/xmlUnits/allUnits.xml";
			System.IO.FileInfo f = new System.IO.FileInfo(filepath);
			
			System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
			// The empty document is cloned and given no resolver before loading, so the file
			// cannot pull in external resources.
			System.Xml.XmlDocument newdoc = (System.Xml.XmlDocument) doc.Clone();
			newdoc.XmlResolver = null;
			// The stream opened here is not closed by this method.
			newdoc.Load(f.OpenRead());
			
			System.Xml.XmlDocument document = newdoc;
			System.Xml.XmlElement root = document.DocumentElement;
			
			populateEntities(root);
			
			bIsDataLoaded = true;
		}
		
		/// <summary>
		/// parses the DOM of the XML structure and gets the requisite elements from it
		/// to fill the cache
		/// </summary>
		/// <param name="objRootElement">the root element of the XML document</param>
		private void  populateEntities(System.Xml.XmlElement objRootElement)
		{
			// Processing tags
			System.Xml.XmlNodeList nodes = objRootElement.ChildNodes;
			System.Xml.XmlNode node = null, iterNode = null, innernode = null;
			System.Xml.XmlNodeList iterList = null, innerNodes = null;
			System.Xml.XmlNamedNodeMap unitMap = null, curMap = null;
			
			for (int i = 0; i < nodes.Count; i++)
			{
				node = nodes.Item(i);
				
				// Element names are matched without regard to case, but the child names in
				// endElement must match exactly.
				if ("ENTITY".ToUpper().Equals(node.Name.ToUpper()))
				{
					
					// Process the Start Element
					curMap = node.Attributes;
					
					startElement("ENTITY", curMap);
					
					innerNodes = node.ChildNodes;
					
					//Process internal nodes
					for (int j = 0; j < innerNodes.Count; j++)
					{
						iterNode = innerNodes.Item(j);
						
						if ("UNIT".ToUpper().Equals(iterNode.Name.ToUpper()))
						{
							// Process the Start Element
							unitMap = iterNode.Attributes;
							
							startElement("UNIT", unitMap);
							
							iterList = iterNode.ChildNodes;
							for (int k = 0; k < iterList.Count; k++)
							{
								innernode = iterList.Item(k);
								
								// Child elements with no text node are skipped, so the unit keeps
								// the default for that field.
								if (innernode.ChildNodes.Item(0) != null)
								{
									endElement(innernode.Name, innernode.ChildNodes.Item(0).Value);
								}
							}
							// The unit is stored under the key built from the id attribute, even
							// if an ID child element changed UnitID afterwards.
							m_objUnit.EntityID = m_intEntityID;
							m_intUnitCount++;
							m_objHashID[m_strHashKey] = m_objUnit;
						}
					}
					
					//Reinitialize EntityID & HashKey
					m_strHashKey = "";
					m_intEntityID = 0;

					// The bound is the unit count of an entity, not its highest id. Ids that skip
					// numbers can therefore exceed the bound and go unseen.
					if (m_intUnitCount > intMaxUnitID)
					{
						intMaxUnitID = m_intUnitCount;
					}
					m_intUnitCount = 0;
				}
			}
		}

		/// <summary>
		/// Called every time a start element is processed. An ENTITY element sets the current entity,
		/// a UNIT element creates a new unit and its hash key.
		/// </summary>
		/// <param name="name">the string which contains the name of the start element that has been processed</param>
		/// <param name="objNodeMap">the attributes of the element</param>
		public virtual void  startElement(System.String name, System.Xml.XmlNamedNodeMap objNodeMap)
		{
			if (name.Equals("UNIT"))
			{ 
				// The hash key needs the entity id set by the enclosing ENTITY element, so ENTITY
				// must be handled before its units.
				m_objUnit = new Unit();
				m_objUnit.UnitID = System.Int32.Parse(((System.Xml.XmlAttribute) objNodeMap.GetNamedItem("id")).Value);
				m_strHashKey = ((System.Int32) (m_intEntityID)) + "" + ((System.Xml.XmlAttribute) objNodeMap.GetNamedItem("id")).Value;
				m_strHashKey = m_strHashKey.Trim();
			}
			if (name.Equals("ENTITY"))
			{
				vcEntities.Add((System.Int32.Parse(((System.Xml.XmlAttribute) objNodeMap.GetNamedItem("id")).Value)));
				m_intEntityID = System.Int32.Parse(((System.Xml.XmlAttribute) objNodeMap.GetNamedItem("id")).Value);
				m_objUnit = new Unit();
			}
		}
		
		/// <summary>
		/// Processes an end element and sets its value on the current unit
		/// </summary>
		/// <param name="name">the string whose name is to be processed</param>
		/// <param name="value">the value of the element to be processed</param>
		public virtual void  endElement(System.String name, System.String value)
		{
			// Every parsed field is echoed to the console while loading.
			System.Console.Out.WriteLine(name + " " + value);
			if (name.Equals("ID"))
			{
				m_objUnit.UnitID = System.Int32.Parse(value);
			}
			if (name.Equals("NAME"))
			{
				m_objUnit.UnitName = value;
			}
			if (name.Equals("CONV"))
			{
				// float.Parse follows the current culture, so the decimal separator in the file
				// must suit it.
				m_objUnit.Conversion = (float) (float.Parse(value));
			}
			if (name.Equals("SYSTEM"))
			{
				m_objUnit.Unit_System = value;
			}
			if (name.Equals("isSIDEFAULT"))
			{
				m_objUnit.SI_Default = System.Int32.Parse(value);
			}
			if (name.Equals("METRICDEFAULT"))
			{
				m_objUnit.Metric_Default = System.Int32.Parse(value);
			}
			if (name.Equals("IMPERIALDEFAULT"))
			{
				m_objUnit.Imperial_Default = System.Int32.Parse(value);
			}
		}
	}
}
