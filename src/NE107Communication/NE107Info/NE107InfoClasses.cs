using System;
using System.Collections;
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using IXRIRIO.TurboDataSet;

namespace NE107Info
{
    /// <summary>
    /// Contains the status information
    /// </summary>
    [Serializable]
    public class InformationSet
    {
        private ArrayList m_categories;

        private EventGroup[] m_eventGroups;

        private ArrayList m_deviceInfos;

        private string m_rawDataMapping;
        /// <summary>
        /// Accepts only status or mask strings that carry exactly 32 bits as two hex characters per
        /// byte. A null string throws instead of returning false.
        /// </summary>
        bool CheckRawData(string rawData)
        {
            bool result = true;

            //since each byte is converted to two characters we expect
            //the double length
            int realLength = rawData.Length;
            // 32 / 8 is integer division, so this is 4 bytes and a valid string is exactly 8 hex
            // characters, for example "0000A001".
            int expectedLength = (int)Math.Ceiling(((float)(32 / 8)));
            if (realLength != (expectedLength * 2))
            {
                result = false;
            }

            return result;
        }

        /// <summary>
        /// Reads byte number index from a hex string, taking two characters per byte. For example,
        /// index 1 of "00A10000" reads "A1", which is 161.
        /// </summary>
        int GetValueFromRawData(string rawDataString, int index)
        {
            return (int)Convert.ToUInt32(
                "" + rawDataString[index * 2] + rawDataString[index * 2 + 1], 16);
        }



        /// <summary>
        /// The mapping string holds one byte per group, so 32 groups give 64 hex characters, and
        /// group n sits at characters 2n and 2n+1. For example, group 3 reads characters 6 and 7.
        /// </summary>
        public ulong GetCategoryMaskFromMapping(int groupIndex)
        {
            // This is returned when the mapping does not have 64 characters, so a group then
            // counts as mapped to every category bit except bit 63.
            ulong mask = 0x7fffffffffffffff;
			
            if (m_rawDataMapping.Length == 64)
            {
                mask = Convert.ToUInt64(""+m_rawDataMapping[groupIndex * 2] + m_rawDataMapping[groupIndex * 2 + 1], 16);
            }
			
            return mask;
        }

        /// <summary>
        /// Creates deep clone of current InformationSet
        /// </summary>
        /// <returns>Cloned status information</returns>
        public InformationSet DeepClone()
        {
            try
            {
                using (MemoryStream stream = new MemoryStream())
                {
                    System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter =
                        new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                    formatter.Serialize(stream, this);
                    stream.Position = 0;
                    return (InformationSet)formatter.Deserialize(stream);
                }
            }
            catch (Exception ex)
            {
                Methods.CNE107Methods.ShowExceptionMessage(ex,
                 System.Reflection.MethodBase.GetCurrentMethod(), null);
                return null;
            }
        }
        /// <summary>
        /// constructor
        /// </summary>
        public InformationSet()
        {
            m_categories = new ArrayList();

            m_eventGroups = new EventGroup[32];

            m_deviceInfos = new ArrayList();
        }

        #region Load DM data
        /// <summary>
        /// Load the information from the xml file
        /// </summary>
        /// <param name="a_appPath">The path to the XMLData</param>
        /// <returns></returns>
        public bool LoadCategories(string a_appPath)
        {
            // Get the ne107 file and look for the information table
            string filePath = Path.Combine(a_appPath, "XMLData");

            filePath = Path.Combine(filePath, "DTMDataModel.xml");

            IXRIRIO.TurboDataSet.CTurboDataSet ne107 = new IXRIRIO.TurboDataSet.CTurboDataSet();

            IXRIRIO.TurboDataSet.CTurboDataTable categoryTable =
                new IXRIRIO.TurboDataSet.CTurboDataTable();

            ne107.readXml(filePath);

            categoryTable = ne107.getTable(
                "NE107_CATEGORIES"
            );

            int numCategories = categoryTable.getRowCount();

            for (int i = 0; i < numCategories; i++)
            {
                string name;

                UInt64 id = Convert.ToUInt64(categoryTable.getItem("ID", i));

                string tmpMaskBit = categoryTable.getItem("MaskBit", i);

                UInt64 maskBit;

                if (tmpMaskBit.Length > 0)
                {
                    maskBit = Convert.ToUInt64(tmpMaskBit);
                }
                else
                {
                    maskBit = 0;
                }

                name = categoryTable.getItem("Name", i);

                string desc = categoryTable.getItem("Description", i);

                // Empty categories are not processed
                if (name == "")
                {
                    continue;
                }

                string LetterSymbol = categoryTable.getItem("LetterSymbol", i);
                string iconFile = categoryTable.getItem("IconFile", i);
                string symbolFile = categoryTable.getItem("SymbolFile", i);

                Category cat = new Category(LetterSymbol, name, desc, iconFile,
                     symbolFile, maskBit, id);
                m_categories.Add(cat);
            }

            return true;
        }

        /// <summary>
        /// Load the information from the xml file
        /// </summary>
        /// <param name="a_appPath">The path to the XMLData </param>
        /// <returns></returns>
        public bool LoadGroupsAndEvents(string a_appPath, string eventGroupsTableName = null)
        {
            // The fallback texts are static and are set before any group is built, so groups made
            // later by AddFallbackGroup use them as well.
            EventGroup.FallbackGroupLabel = NE107Controls.Constants.TEXTREF_FALLBACK_GROUP_LABEL;
            EventGroup.FallbackGroupDescription = NE107Controls.Constants.TEXTREF_FALLBACK_GROUP_DESCRIPTION;
            Event.FallbackEventLabel = NE107Controls.Constants.TEXTREF_FALLBACK_EVENT_LABEL;
            Event.FallbackEventDescription = NE107Controls.Constants.TEXTREF_FALLBACK_EVENT_DESCRIPTION;
            Event.FallbackEventMeasure = NE107Controls.Constants.TEXTREF_FALLBACK_EVENT_ACTIONTOREMOVE;
            // Get the ne107 file and look for the information table
            string filePath = Path.Combine(a_appPath, "XMLData");

            filePath = Path.Combine(filePath, "DTMDataModel.xml");

            IXRIRIO.TurboDataSet.CTurboDataSet ne107 = new IXRIRIO.TurboDataSet.CTurboDataSet();

            ne107.readXml(filePath);

            IXRIRIO.TurboDataSet.CTurboDataTable ne107GroupsTable = ne107.getTable(
                (String.IsNullOrEmpty(eventGroupsTableName) ? "NE107_EVENT_GROUPS"
                    : eventGroupsTableName)
            );
            if (ne107GroupsTable == null)
            {
                throw new Exception("Table "+"NE107_EVENT_GROUPS"+" is not present.");
            }
            int numGroups = ne107GroupsTable.getRowCount();
            if (numGroups != 32)
            {
                throw new Exception("Event group count in data model table " + "NE107_EVENT_GROUPS"
                    + " is " + numGroups.ToString()
                    + ", but should be " + 32.ToString()
                    + ".");
            }

            for (UInt64 i = 0; i < ((UInt64)numGroups); i++)
            {
                UInt64 id = Convert.ToUInt64(ne107GroupsTable.getItem("ID", (Int32)i));
                string tableDetails = ne107GroupsTable.getItem("TableDetails", (Int32)i);

                string name = ne107GroupsTable.getItem("Name", (Int32)i);

                // A row with an empty name leaves its slot null, and its event table is never
                // read. The status and mapping methods later fill such a slot with a fallback
                // group.
                if (name == "")
                {
                    continue;
                }

                string desc = ne107GroupsTable.getItem("Description", (Int32)i);

                string measures = ne107GroupsTable.getItem("MeasuresToSolve", (Int32)i);

                string strMask = ne107GroupsTable.getItem("CategoryMapping", (Int32)i);

                UInt64 mask;

                if (strMask.Length > 0)
                {
                    mask = Convert.ToUInt64(strMask);
                }
                else
                {
                    mask = 0;
                }

                bool mappingFixed =
                    (ne107GroupsTable.getItem("MappingConstant", (Int32)i).ToLower() == "true");


                EventGroup eventGroup = new EventGroup(name, desc, measures, id);
                eventGroup.MappingFixed = mappingFixed;
                eventGroup.CategoryMask = mask;
                m_eventGroups[(int)i] = eventGroup;

                IXRIRIO.TurboDataSet.CTurboDataTable ne107EventTable = ne107.getTable(
                    tableDetails
                );
                if (ne107EventTable == null)
                {
                    throw new Exception("Table " + tableDetails + " is not present.");
                }

                int numEvents = ne107EventTable.getRowCount();
                if (numEvents != 32)
                {
                    throw new Exception("Event count in datamodel table " + tableDetails
                        + " is " + numEvents.ToString()
                        + ", but should be " + 32.ToString()
                        + ".");
                }
                for (Int32 j = 0; j < numEvents; j++)
                {
                    string tmpID = ne107EventTable.getItem("ID", j);

                    UInt64 eventID;

                    if (tmpID.Length > 0)
                        eventID = Convert.ToUInt64(tmpID);
                    else
                        eventID = 0;

                    name = ne107EventTable.getItem("Name", j);

                    // Events with empty names are skipped, so a group can hold fewer than 32
                    // events.
                    if (name == "")
                    {
                        continue;
                    }

                    desc = ne107EventTable.getItem("Description", j);

                    measures = ne107EventTable.getItem("MeasuresToSolve", j);

                    Event eventClass = new Event(name, desc, measures, eventID);

                    eventGroup.AddEvent(eventClass);
                }
            }

            return true;
        }

        /// <summary>
        /// Load the icon list which is used.
        /// </summary>
        /// <param name="a_appPath"> The application path</param>
        /// <returns></returns>
        public ImageList LoadIcons(string a_appPath)
        {
            string file;
            int iconIndex = 0;
            ImageList imageList = new ImageList();

            foreach (Category cat in this.m_categories)
            {
                if (cat.iconName.Length == 0)
                {
                    cat.iconIndex = -1;
                }
                else
                {
                    file = Path.Combine(a_appPath, cat.iconName);

                    // Image.FromFile throws if the file is missing, and that stops the load for
                    // the rest of the categories.
                    imageList.Images.Add(Image.FromFile(file));

                    cat.iconIndex = iconIndex;
                    iconIndex++;
                }
            }
            return imageList;
        }
        #endregion
        /// <summary>
        /// Resets the status of all events
        /// </summary>
        public void ResetStatus()
        {
            foreach ( EventGroup group in m_eventGroups ) {
                if ( group == null ) {
                    continue;
                 }
                for ( UInt64 i = 0; i < 32; i++ ) {
                    Event eventClass = group.GetEvent( i, false );
                    if ( eventClass == null ) {
                        continue;
                    }
                    eventClass.IsRaised = false;
                }
            }
        }

        /// <summary>
        /// The overall categories of the current device.
        /// </summary>
        /// <returns>The overall category mask</returns>
        public ulong GetOverallCategoryMask()
        {
            ulong overallCategoryMask = 0;
            foreach ( Category categoryClass in m_categories ) {
                if ( categoryClass == null ) {
                    continue;
                }
                overallCategoryMask |= categoryClass.mask;
            }
            return overallCategoryMask;
        }

        #region The events which are currently raised
        /// <summary>
        /// Gives a list with all raised categories.
        /// </summary>
        /// <returns>ArrayList with Category instances.</returns>
        public ArrayList GetRaisedCategories(bool showAllDeviceStatuses = false)
        {
            ArrayList categories = new ArrayList();
            ulong categoryMaskRaised = 0;
            foreach ( EventGroup eventGroup in m_eventGroups ) {
                if ( eventGroup == null ) {
                    continue;
                }
                ArrayList events = eventGroup.GetRaisedEvents( showAllDeviceStatuses );
                if ( events.Count <= 0 ) {
                    continue;
                }
                // A group counts only if it has at least one raised event. Its whole category mask
                // is then added.
                categoryMaskRaised |= eventGroup.CategoryMask;
            }
            for ( int indexBits = 7; indexBits >= 0; indexBits-- ) {
                ulong mask = ( ( ulong )1 ) << indexBits;
                if ( !(((categoryMaskRaised & mask) == mask))) {
                    continue;
                }
                foreach ( Category categoryClass in m_categories ) {
                    if ( categoryClass.mask != mask ) {
                        continue;
                    }
                    categories.Add( categoryClass );
                }
            }
            categories.Sort();
            return categories;
        }

        /// <summary>
        /// Gives a list with raised event group categories for one category.
        /// </summary>
        /// <returns>ArrayList with EventGroup instances.</returns>
        public ArrayList GetRaisedGroups(ulong categoryID, bool showAllDeviceStatuses = false)
        {
            ArrayList eventGroups = new ArrayList();
            Category categoryClass = GetCategory( categoryID );
            if ( categoryClass == null ) {
                return null;
            }
            foreach ( EventGroup eventGroup in m_eventGroups ) {
                if (eventGroup == null
                    || ( eventGroup.CategoryMask & ( ((ulong)1) << (int)categoryClass.maskBit ) ) == 0
                ) {
                    continue;
                }
                if ( eventGroup.GetRaisedEvents( showAllDeviceStatuses ).Count <= 0 ) {
                    continue;
                }
                eventGroups.Add( eventGroup );
            }
            eventGroups.Sort();
            return eventGroups;
        }

        /// <summary>
        /// Gives a list with raised event groups.
        /// </summary>
        /// <returns>ArrayList with EventGroup instances.</returns>
        public ArrayList GetRaisedGroups()
        {
            ArrayList eventGroups = new ArrayList();
            foreach ( EventGroup eventGroup in m_eventGroups ) {
                if (eventGroup == null || eventGroup.CategoryMask == 0
                    || eventGroup.GetRaisedEvents( false ).Count <= 0 ) {
                    continue;
                }
                eventGroups.Add( eventGroup );
            }
            eventGroups.Sort( new GroupPriorityComparer_Obj( this ) );
            return eventGroups;
        }

        /// <summary>
        /// Gives a list with raised events.
        /// </summary>
        /// <returns>ArrayList with EventGroup instances.</returns>
        public ArrayList GetRaisedEvents(ulong a_eventGroupID,
		 bool showAllDeviceStatuses = false)
        {
            // Valid group IDs run from 0 to 31. Anything else returns null, as a missing or
            // unmapped group does.
            if ( a_eventGroupID >= 32 ) {
                return null;
            }
            EventGroup eventGroup = GetEventGroup( a_eventGroupID );
			
            if ( eventGroup != null && eventGroup.CategoryMask == 0 ) {
                eventGroup = null;
            }
            if ( eventGroup == null ) {
                return null;
            }
            return eventGroup.GetRaisedEvents( showAllDeviceStatuses );
        }

        /// <summary>
        /// Gives the number of raised events.
        /// </summary>
        /// <returns>Int32 with number of raised events</returns>
        public Int32 GetRaisedEventCount()
        {
            Int32 count = 0;

            foreach (EventGroup eventGroup in m_eventGroups)
            {
                if (eventGroup == null || eventGroup.CategoryMask == 0)
                {
                    continue;
                }

                for (UInt64 index = 0; index < 32; index++)
                {
                    Event eventInstance = eventGroup.GetEvent(index, false);
                    if (eventInstance == null || !eventInstance.IsRaised)
                    {
                        continue;
                    }
                    count++;
                }
            }

            return count;
        }

        #endregion

        #region getter for objects

        /// <summary>
        /// Gets all events from a specific event group
        /// </summary>
        /// <param name="a_eventGroupID"> The event group ID</param>
        /// <returns></returns>
        public ArrayList GetAllEvents(ulong a_eventGroupID)
        {
            if (a_eventGroupID >= 32)
            {
                return null;
            }

            EventGroup eventGroup = GetEventGroup(a_eventGroupID);
            if (eventGroup == null)
            {
                return null;
            }
            return eventGroup.GetAllEvents();
        }

        /// <summary>
        /// Gets a category by it's ID
        /// </summary>
        /// <param name="a_ID">The Category ID</param>
        /// <returns> null or a category instance</returns>
        public Category GetCategory(ulong a_ID)
        {
            foreach(Category category in m_categories){
                if(category.ID == a_ID){
                    return category;
                }
            }
            return null;
        }

		/// <summary>
		/// Gets a list of all available categories.
		/// </summary>
		/// <returns>List of available categories. Sorted by priority.</returns>
		public ArrayList GetCategories()
        {
			ArrayList categories = new ArrayList();
			foreach (Category category in m_categories)
			{
				categories.Add(category);
			}
			categories.Sort();
			return categories;
		}

        /// <summary>
        /// Gets an event group by it's ID
        /// </summary>
        /// <param name="a_groupID">The Event group ID</param>
        /// <returns>null or an event group instance</returns>
        public EventGroup GetEventGroup(ulong a_groupID)
        {
            EventGroup eventGroup = null;
            // Returns null outside 0 to 31 and for slots left empty by the data model.
            if ( a_groupID >= 0 && a_groupID < 32 )
            {
                eventGroup = m_eventGroups[ a_groupID ];
            }
            return eventGroup;
        }

        /// <summary>
        /// Sets the event group at the given index
        /// </summary>
        /// <param name="eventGroupIndex">The event group index</param>
        /// <param name="eventGroup">The event group instance</param>
        public void SetEventGroup(int eventGroupIndex, EventGroup eventGroup)
        {
            m_eventGroups[eventGroupIndex] = eventGroup;
        }

		/// <summary>
		/// Gets an array list with all event groups, sorted either by category
		/// priority or by their default order.
		/// </summary>
		/// <returns>An array list with event groups</returns>
		public ArrayList GetEventGroups(bool sortByCategoryPriority)
        {
            // Null slots are included. The priority comparer puts them last.
            ArrayList eventGroups = new ArrayList();
            foreach ( EventGroup eventGroup in m_eventGroups ) {
                eventGroups.Add( eventGroup );
            }
            if ( sortByCategoryPriority )
            {
                eventGroups.Sort( new GroupPriorityComparer_Obj( this ) );
            }
            else
            {
                eventGroups.Sort();
            }
            return eventGroups;
        }

		/// <summary>
		/// Gives the category which is of highest priority from the current device
		/// </summary>
		/// <param name="a_groupID"> The numerical event group</param>
        /// <returns> null or the category instance</returns>
		public Category GetHighestPriorityCategory(ulong a_groupID)
        {
			EventGroup eventGroup = GetEventGroup(a_groupID);
			if (eventGroup == null)
			{
				return null;			
			}

			ArrayList categories = new ArrayList();

			foreach (Category category in m_categories)
			{
				if ((eventGroup.CategoryMask & (category.mask)) > 0)
				{
					categories.Add(category);
				}
			}
			
			categories.Sort();
			if (categories.Count <= 0)
            {
				return null;
			}
			return (Category) categories[0];
		}

		/// <summary>
		/// Gives the event from given group and event id
		/// </summary>
		/// <param name="a_groupID">The numeric event group</param>
		/// <param name="a_eventID">THe numeric event</param>
		/// <returns></returns>
		public Event GetEvent(ulong a_groupID, ulong a_eventID)
        {
			EventGroup eventGroup = GetEventGroup(a_groupID);
			if (eventGroup == null)
			{
				return null;
			}
			return eventGroup.GetEvent(a_eventID,false);

		}

        /// <summary>
        /// Only category IDs up to and including the warning category count as meaningful.
        /// </summary>
        public bool MeasurementValueMeaningful( ulong a_highestPriorityCategoryID )
        {
            return a_highestPriorityCategoryID <= (ulong) FieldInstrumentCategories.PT_CATEGORY_WARNING;
        }

        public ArrayList GetDeviceInfos()
        {
            return m_deviceInfos;
        }
        #endregion
        #region Mapping data handling

        /// <summary>
        /// DTM2 only, contains the mapping/override information.
        /// </summary>
        /// <param name="a_rawDataString"></param>
        /// <returns></returns>
        public bool SetMapping(string a_rawDataString, bool a_quiet)
        {
            // Store it as a class variable. Dont care whether it is corrupt.
            m_rawDataMapping = a_rawDataString;

            if (m_rawDataMapping.Length != 64)
            {
                if ( !a_quiet ) {
                    Methods.CNE107Methods.ShowError("The mapping data received from device has incorrect length.");
                }
                return false;
            }

            // Every group's mapping must be a subset of the union of all category masks. Bits
            // outside it would point to no category.
            ulong compatibleCategoryMask = GetOverallCategoryMask();
            
            for (int index = 0; index < 32; index++)
            {
                // Extract the categories the group is mapped to
                ulong mappingMask = GetCategoryMaskFromMapping(index);

                // Check if the mask is in overall category mask
                if ((mappingMask & compatibleCategoryMask) != mappingMask)
                {
                    if ( !a_quiet ) {
                        Methods.CNE107Methods.ShowError("The mapping data received from device is incompatible. Bits are set to which no category belongs.");
                    }
                    // Returns on the first bad group. Groups with a lower index have already taken
                    // their new masks.
                    return false;
                }

                // Get the group and assign the mask
                EventGroup eventGroup = GetEventGroup((ulong)index);
                if (eventGroup != null)
                {
                    eventGroup.CategoryMask = mappingMask;
                }
                else
                {
                    // An empty slot gets a fallback group, so every index is filled once the
                    // mapping has been accepted.
                    AddFallbackGroup( (ulong)index, mappingMask );
                }
            }

            return true;
        }

        public string GetMapping()
        {
            string mapping = "";

            foreach (EventGroup group in m_eventGroups)
            {
                if (group != null)
                {
                    // Each group should give two hex digits here. The final length check returns
                    // null when the total does not come to 32 groups times 2 characters.
                    string temp = Convert.ToString((Int16)group.CategoryMask, 16);
                    //"conversion" to string sometimes results in only onc character
                    if (temp.Length == 1)
                    {
                        temp = "0" + temp;
                    }
                    mapping = mapping + temp;
                }
                else
                {
                    // An empty slot still takes its two characters, so later groups stay at the
                    // position of their index.
                    mapping = mapping + "00";
                }
            }


            // Returns null rather than a string the device would read at the wrong byte offsets.
            if (mapping.Length != 64)
                return null;

            return mapping;
        }

        /// <summary>
        /// Decodes which groups are raised. Byte i of the string covers groups 8i to 8i+7, with bit
        /// j standing for group 8i+j. For example, "01000080" raises group 0 (the first byte is
        /// 0x01) and group 31 (the last byte is 0x80).
        /// </summary>
        public bool ExtractRaisedGroupIndices(string a_rawDataString,
            out ArrayList raisedGroups)
        {
            raisedGroups = new ArrayList();

            // Validate it to be 32 bit
            if (!CheckRawData(a_rawDataString))
            {
                Methods.CNE107Methods.ShowError("The group status received from the device has incorrect length.");
                return false;
            }

            //we expect this number of bytes
            int expectedLength = (int)Math.Ceiling(((float)(32 / 8)));

            int groupID = 0;
            // Look for masks in the group (0 - FFFFFFFF) and store it in the list.
            for (int i = 0; i < expectedLength; i++)
            {
                int valueFromRawData = GetValueFromRawData(a_rawDataString, i);

                // There are 8 bits of a byte which stand for one system group external state
                // if the bit is set the group needs to be displayed and
                // its detailed status sent
                for (int j = 0; j < 8; j++)
                {
                    if ((valueFromRawData & (1 << j)) != 0)
                    {
                        raisedGroups.Add((UInt64)(j + groupID));
                    }
                }

                // Next set of bits of a complete byte
                groupID += 8;
            }

            // Indices are sorted through their groups, so the result comes out in category
            // priority order, not in bit order.
            raisedGroups.Sort( new GroupPriorityComparer_Idx( this ) );

            return true;
        }

        public void AddFallbackGroup(ulong id, ulong mask)
        {
            EventGroup fallback = EventGroup.CreateFallbackGroup( id );
            fallback.CategoryMask = mask;
            SetEventGroup( (Int32)id, fallback );
        }

        /// <summary>
        /// Sets the raised flag of every event in one group from a 32-bit status string, with the
        /// same byte and bit layout as the group status.
        /// </summary>
        public bool SetGroupStatus(ulong groupID, string a_rawDataString)
        {
            if (groupID < 0 || groupID >= 32)
            {
                Methods.CNE107Methods.ShowError("SetGroupStatus(): Invalid group index.");
                return false;
            }

            // Validate it to be 32 bit
            if (!CheckRawData(a_rawDataString))
            {
                Methods.CNE107Methods.ShowError("The detailed group status received from the device has incorrect length.");
                return false;
            }

            EventGroup eventGroup = GetEventGroup(groupID);
            // A status may arrive for a group that the data model left empty. A fallback group is
            // made, using its category from the device mapping.
            if (eventGroup == null)
            {
                AddFallbackGroup(groupID, GetCategoryMaskFromMapping((int)groupID));
                eventGroup = GetEventGroup(groupID);
            }

            // Always the 32bit wide data needs to be self consistent
            int expectedLength;
            expectedLength = (int)Math.Ceiling(((float)(32 / 8)));

            int eventID = 0;
            // Look for events in the group (0 - FFFFFFFF) and store it in the list.
            for (int i = 0; i < expectedLength; i++)
            {
                int valueFromRawData = GetValueFromRawData(a_rawDataString, i);

                // There are 8 bits of a byte which stand for one system group external state
                for (int j = 0; j < 8; j++)
                {
                    UInt64 tempEventID = (UInt64)(j + eventID);
                    bool set = (valueFromRawData & (1 << j)) != 0;
                    // The raised state is passed on as the second argument, and events that come
                    // back null are skipped.
                    Event eventClass = eventGroup.GetEvent(tempEventID, set);
                    if (eventClass != null)
                    {
                        eventClass.IsRaised = set;
                    }
                }

                // Next set of bits of a complete byte
                eventID += 8;
            }

            return true;
        }



        /// <summary>
        /// Copies the device's event mask into the enabled flags. Bits for which no event is
        /// returned are ignored.
        /// </summary>
        public bool SetGroupMask(ulong groupID, string a_rawDataString)
        {
            EventGroup eventGroup = GetEventGroup(groupID);
            if (eventGroup == null)
            {
                Methods.CNE107Methods.ShowError("SetGroupMask(): Invalid group index.");
                return false;
            }
            
            // Always the 32bit wide data needs to be self consistent
            int expectedLength;
            expectedLength = (int)Math.Ceiling(((float)(32 / 8)));

            // Validate it to be 32 bit
            if (!CheckRawData(a_rawDataString))
            {
                Methods.CNE107Methods.ShowError("The group mask received from the device has incorrect length.");
                return false;
            }

            int eventID = 0;
            // Look for masks in the group (0 - FFFFFFFF) and store it in the list.
            for (int i = 0; i < expectedLength; i++)
            {
                // From a byte within to chars and the two bytes filled either
                // with 0 or 1 the int value for this element is calculated.
                int valueFromRawData = GetValueFromRawData(a_rawDataString, i);

                // There are 8 bits of a byte which stand for one system group external mask
                for (int j = 0; j < 8; j++)
                {
                    UInt64 tempEventID = (UInt64)(j + eventID);
                    Event eventClass = eventGroup.GetEvent(tempEventID, false);
                    if (eventClass != null)
                    {
                        bool set = (valueFromRawData & (1 << j)) != 0;
                        eventClass.enabled = (set);
                    }
                }

                // Next set of bits of a complete byte
                eventID += 8;
            }

            return true;
        }
        /// <summary>
        /// Builds the mask to write back. It starts from the device's own bytes and overwrites only
        /// the bits of events that exist, so bits without an event keep the device's value. It
        /// returns "" on any error.
        /// </summary>
        public string UpdateGroupMask(ulong groupID, string a_rawDataString)
        {
            EventGroup eventGroup = GetEventGroup(groupID);
            if (eventGroup == null)
            {
                Methods.CNE107Methods.ShowError("UpdateGroupMask(): Invalid group index.");
                return "";
            }

            // Validate it to be 32 bit
            if (!CheckRawData(a_rawDataString))
            {
                Methods.CNE107Methods.ShowError("The group mask received from the device has incorrect length.");
                return "";
            }

            int maskLength = a_rawDataString.Length;
            // Since a byte is represented within 2 characters we multiply with two
            int expectedLength;
            expectedLength = (int)Math.Ceiling(((float)(32 / 8)));

            int eventID = 0;

            // Allocate memory for the new mask
            char[] newMask = new char[maskLength];
            // Look for masks in the group (0 - FFFFFFFF) and store it in the list.
            for (int i = 0; i < expectedLength; i++)
            {
                // From a byte within to chars and the two bytes filled either
                // with 0 or 1 the int value for this element is calculated.
                int valueFromRawData = GetValueFromRawData(a_rawDataString, i);

                // There are 8 bits of a byte which stand for one system group external mask
                for (int j = 0; j < 8; j++)
                {
                    UInt64 tempEventID = (UInt64)(j + eventID);
                    Event eventClass = eventGroup.GetEvent(tempEventID, false);
                    if (eventClass != null)
                    {
                        if (eventClass.enabled== true)
                        {
                            valueFromRawData = valueFromRawData | (1 << j);
                        }
                        else
                        {
                            // Only bit j is cleared, so the other bits of the byte keep what the
                            // device sent.
                            valueFromRawData = valueFromRawData & (~(1 << j));
                        }
                    }
                }
                // convert an integer back into a 2 hex digit string
                string intToHexDigits = Convert.ToString(valueFromRawData, 16);
                // prepend 0 if necessary
                while (intToHexDigits.Length < 2)
                    intToHexDigits = "0" + intToHexDigits;
                // transfer into newMask memory
                newMask[i * 2] = intToHexDigits[0];
                newMask[i * 2 + 1] = intToHexDigits[1];

                // Next set of bits of a complete byte
                eventID += 8;
            }
            //build up a string from the chars
            string result = "";
            foreach (char newMaskChar in newMask) 
                result = result + newMaskChar.ToString();

            return result;
        }
        /// <summary>
        /// Swaps the byte order of a 32-bit value. For example, 0x00000001 becomes 0x01000000.
        /// </summary>
        public uint ReverseBytes(uint val)
        {
            return ((val & 0xFF) << 24) | 
                ((val & 0xFF00) << 8) | 
                ((val & 0x00FF0000) >> 8) | 
                ((val & 0xFF000000) >> 24);
        }

        /// <summary>
        /// Builds the enabled mask with bit n for event ID n. The bytes are then reversed so that
        /// events 0 to 7 land in the lowest-addressed byte, the same byte that comes first in the
        /// hex strings above. It returns 0 on an invalid or empty group.
        /// </summary>
        public uint GetGroupMask(ulong groupID)
        {
            if (groupID >= 32)
            {
                Methods.CNE107Methods.ShowError("GetGroupMask(): Invalid group index.");
                return 0;
            }

            EventGroup eventGroup = GetEventGroup(groupID);
            if (eventGroup == null)
            {
                Methods.CNE107Methods.ShowError("GetGroupMask(): Group not found.");
                return 0;
            }

            UInt32 mask = 0;

            ArrayList events = eventGroup.GetAllEvents();
            foreach (Event eventClass in events)
            {
                // Test the event and its parent group bits
                if (eventClass != null && eventClass.enabled)
                {
                    // This is only valid for event IDs 0 to 31, because a 32-bit shift count wraps
                    // at 32.
                    mask |= (((UInt32)1) << (Int32)eventClass.ID);
                }
            }

            return ReverseBytes(mask);
        }

        #endregion

        #region Device Info
        /// <summary>
        /// Names that are null or empty are dropped silently. The method always returns true.
        /// </summary>
        public bool AddDeviceInfo(string paramName, string paramValue)
        {
            if (m_deviceInfos != null)
            {
                if (!string.IsNullOrEmpty(paramName))
                {
                    DeviceInfo deviceInfo = new DeviceInfo(paramName,
                        paramValue);
                    m_deviceInfos.Add(deviceInfo);
                }
            }
            return true;
        }

        public void ClearDeviceInfo()
        {
            // Clear the device infos
            if (m_deviceInfos != null)
            {
                if (m_deviceInfos.Count > 0)
                {
                    m_deviceInfos.Clear();
                }
            }
        }
        #endregion

        #region Comparer classes
        /// <summary>
        /// Sorts ints in descending order.
        /// </summary>
        private class reverseIntComparer : System.Collections.IComparer
        {
            #region IComparer Members

            public int Compare( object x, object y )
            {
                int first = ( int )x;
                int second = ( int )y;

                if ( first > second ) {
                    return -1;
                }
                if ( first < second ) {
                    return 1;
                }
                return 0;
            }

            #endregion
        }
        /// <summary>
        /// Null groups sort last. Otherwise the higher ID of the highest-priority category comes
        /// first, and on a tie the higher group ID comes first. A group that overlaps no category
        /// sorts after the groups that do.
        /// </summary>
        private class GroupPriorityComparer_Obj : System.Collections.IComparer
        {
            protected InformationSet m_statusInfo;
            public GroupPriorityComparer_Obj( InformationSet a_statusInfo )
            {
                m_statusInfo = a_statusInfo;
            }

            #region IComparer Members

            public virtual int Compare(Object x, Object y) {
                EventGroup eventGroupX = (EventGroup)x;
                EventGroup eventGroupY = (EventGroup)y;

                if (eventGroupX == null)
                {
                    if (eventGroupY == null)
                    {
                        return 0;
                    }
                    return 1;
                }
                if (eventGroupY == null)
                {
                    return -1;
                }

                Category priorityCategoryX = m_statusInfo.GetHighestPriorityCategory( eventGroupX.ID );
                Category priorityCategoryY = m_statusInfo.GetHighestPriorityCategory( eventGroupY.ID );
                if ( priorityCategoryX == null || priorityCategoryY == null ) {
                    return ( priorityCategoryX == null ? 1 : 0 ) - ( priorityCategoryY == null ? 1 : 0 );
                }

                if ( priorityCategoryX.ID < priorityCategoryY.ID ) { 
                    return 1; 
                }
                if ( priorityCategoryX.ID > priorityCategoryY.ID ) { 
                    return -1;
                }
                if ( eventGroupX.ID < eventGroupY.ID ) {
                    return 1;
                }
                if ( eventGroupX.ID > eventGroupY.ID ) {
                    return -1;
                }
                return 0;
            }

            #endregion
        }
        /// <summary>
        /// Compares boxed UInt64 group indices by looking up their groups, so the list must hold
        /// UInt64 values, not ints.
        /// </summary>
        private class GroupPriorityComparer_Idx : GroupPriorityComparer_Obj
        {
            public GroupPriorityComparer_Idx( InformationSet a_statusInfo )
                : base( a_statusInfo )
            {
            }
            #region IComparer Members

            public override int Compare(Object x, Object y) {
                UInt64 first = ( UInt64 )x;
                UInt64 second = ( UInt64 )y;

                EventGroup eventGroupX = m_statusInfo.GetEventGroup( first );
                EventGroup eventGroupY = m_statusInfo.GetEventGroup( second );

                return base.Compare( eventGroupX, eventGroupY );
            }

            #endregion
        }

        #endregion
    }

    [Serializable]
    public class DeviceInfo
    {
        protected string m_name;
        protected string m_value;

        public string Name {
            get { return m_name; }
            set { m_name = value; }
        }

        public string Value
        {
            get { return m_value; }
            set { m_value = value; }
        }

        public DeviceInfo()
        {
        }

        public DeviceInfo(string a_name, string a_value)
        {
            m_name = a_name;
            m_value = a_value;
        }
	};

    [Serializable]
	public class SILStatus
	{
        /// <summary>
        /// The numeric values are fixed explicitly, so keep them if values are stored or compared
        /// elsewhere.
        /// </summary>
        public enum SILMode
        {
            SIL_Off = 0,
            SIL_SafeOperation = 1,
            SIL_SafeConfiguration = 2,
            UnSupported = 3,
        };

		public bool HasSILCapability { get; set; }

        public SILMode DeviceSilMode { get; set; }

        public SILStatus()
        {

        }
	}
}
