// Stand-in for Revit's Autodesk.Revit.DB BuiltInCategory and BuiltInParameter enums and Categories (RevitAPI.dll):
// only the members the add-ins name; the numbers are the stand-in's own, except those the add-ins write as numbers
// (circuits -2008152, fixtures and their tags -20010xx/-20050xx).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public enum BuiltInCategory
    {
        INVALID = -1,
        OST_Views = -2000001,
        OST_Levels = -2000002,
        OST_Sheets = -2000003,
        OST_MEPSpaces = -2000004,
        OST_RvtLinks = -2001352, // Revit's number: Create3DViews names the category by it
        OST_Windows = -2000006,
        OST_Doors = -2000007,
        OST_VolumeOfInterest = -2000008,
        OST_ElectricalCircuit = -2008152,
        OST_Walls = -2000010,
        OST_Rooms = -2000011,
        OST_ElectricalFixtures = -2001060,
        OST_ElectricalFixtureTags = -2005004,
        OST_TitleBlocks = -2000014,
        OST_RoomTags = -2000015,
        OST_MechanicalEquipment = -2001140,
        OST_Lines = -2000017,
        OST_CurtainWallPanels = -2000018,
        OST_Materials = -2000019,
        OST_HVAC_Zones = -2000020,
        OST_ElectricalEquipment = -2000021,
        OST_Wire = -2000022,
        OST_TelephoneDevices = -2000023,
        OST_RevisionClouds = -2000024,
        OST_Revisions = -2000025,
        OST_ProjectBasepoint = -2000026,
        OST_PlumbingFixtures = -2000027,
        OST_Phases = -2000028,
        OST_LightingFixtures = -2001120,
        OST_LightingFixtureTags = -2005008,
        OST_LightingDevices = -2000031,
        OST_LightingDeviceTags = -2000032,
        OST_Floors = -2000033,
        OST_FireAlarmDeviceTags = -2000034,
        OST_DuctTerminal = -2000035,
        OST_CommunicationDevices = -2000036,
        OST_Ceilings = -2000037,
        OST_ProjectInformation = -2000038,
        OST_MatchLine = -2000039,
        OST_ElectricalLoadClassifications = -2000040,
        OST_DetailComponents = -2000041,
        OST_GenericModel = -2000042,
        OST_Furniture = -2000043,
        OST_Viewports = -2000044,
        OST_TextNotes = -2000045,
        OST_MechanicalEquipmentTags = -2005009,
    }

    public enum BuiltInParameter
    {
        INVALID = -1,
        BASEPOINT_ANGLETON_PARAM = -1000001,
        ELEMENT_IS_CLASS_HIDDEN_IN_VISIBILITY_CONTROL = -1000002,
        ELEM_CATEGORY_PARAM = -1000003,
        ELEM_FAMILY_AND_TYPE_PARAM = -1000004,
        ELEM_TYPE_PARAM = -1000005,
        IS_VISIBLE_PARAM = -1000006,
        PHASE_CREATED = -1000007,
        RBS_ELEC_APPARENT_LOAD = -1000008,
        RBS_ELEC_MECHANICAL_LOAD_MOTOR = -1000009,
        RBS_ELEC_NUMBER_OF_POLES = -1000010,
        RBS_ELEC_PANEL_TOTALCKT_PARAM = -1000011,
        RBS_ELEC_VOLTAGE = -1000012,
        ROOM_NAME = -1000013,
        ROOM_NUMBER = -1000014,
        SHEET_IS_PLACEHOLDER = -1000015,
        SHEET_NAME = -1000016,
        SHEET_NUMBER = -1000017,
        VIEWER_VOLUME_OF_INTEREST_CROP = -1000018,
        VIEWPORT_SHEET_NAME = -1000019,
        VIEWPORT_SHEET_NUMBER = -1000020,
        VIEWPORT_VIEW_NAME = -1000021,
        VIEW_DEPENDENCY = -1000022,
        VIEW_DESCRIPTION = -1005114, // the values Project Setup casts from numbers
        VIEW_NAME = -1005112,
        VIEW_PHASE = -1012102,
        VIEW_PHASE_FILTER = -1000026,
        VOLUME_OF_INTEREST_NAME = -1000027,
        WALL_ATTR_ROOM_BOUNDING = -1000028,
        WALL_BASE_CONSTRAINT = -1000029,
        WALL_HEIGHT_TYPE = -1000030,
        ALL_MODEL_INSTANCE_COMMENTS = -1000031,
        SHEET_SCHEDULED = -1000032,
    }

    public partial class Categories : IEnumerable<Category>
    {
        /// <summary>
        /// These display names are fixed English text; Revit gives category names in the language
        /// of the running installation.
        /// </summary>
        internal static readonly Dictionary<BuiltInCategory, string> Names = new Dictionary<BuiltInCategory, string>
        {
            { BuiltInCategory.OST_Views, "Views" },
            { BuiltInCategory.OST_Levels, "Levels" },
            { BuiltInCategory.OST_Sheets, "Sheets" },
            { BuiltInCategory.OST_MEPSpaces, "Spaces" },
            { BuiltInCategory.OST_RvtLinks, "RVT Links" },
            { BuiltInCategory.OST_Windows, "Windows" },
            { BuiltInCategory.OST_Doors, "Doors" },
            { BuiltInCategory.OST_VolumeOfInterest, "Scope Boxes" },
            { BuiltInCategory.OST_ElectricalCircuit, "Electrical Circuits" },
            { BuiltInCategory.OST_Walls, "Walls" },
            { BuiltInCategory.OST_Rooms, "Rooms" },
            { BuiltInCategory.OST_ElectricalFixtures, "Electrical Fixtures" },
            { BuiltInCategory.OST_ElectricalFixtureTags, "Electrical Fixture Tags" },
            { BuiltInCategory.OST_TitleBlocks, "Title Blocks" },
            { BuiltInCategory.OST_RoomTags, "Room Tags" },
            { BuiltInCategory.OST_MechanicalEquipment, "Mechanical Equipment" },
            { BuiltInCategory.OST_Lines, "Lines" },
            { BuiltInCategory.OST_CurtainWallPanels, "Curtain Panels" },
            { BuiltInCategory.OST_Materials, "Materials" },
            { BuiltInCategory.OST_HVAC_Zones, "HVAC Zones" },
            { BuiltInCategory.OST_ElectricalEquipment, "Electrical Equipment" },
            { BuiltInCategory.OST_Wire, "Wires" },
            { BuiltInCategory.OST_TelephoneDevices, "Telephone Devices" },
            { BuiltInCategory.OST_RevisionClouds, "Revision Clouds" },
            { BuiltInCategory.OST_Revisions, "Revisions" },
            { BuiltInCategory.OST_ProjectBasepoint, "Project Base Point" },
            { BuiltInCategory.OST_PlumbingFixtures, "Plumbing Fixtures" },
            { BuiltInCategory.OST_Phases, "Phases" },
            { BuiltInCategory.OST_LightingFixtures, "Lighting Fixtures" },
            { BuiltInCategory.OST_LightingFixtureTags, "Lighting Fixture Tags" },
            { BuiltInCategory.OST_LightingDevices, "Lighting Devices" },
            { BuiltInCategory.OST_LightingDeviceTags, "Lighting Device Tags" },
            { BuiltInCategory.OST_Floors, "Floors" },
            { BuiltInCategory.OST_FireAlarmDeviceTags, "Fire Alarm Device Tags" },
            { BuiltInCategory.OST_DuctTerminal, "Air Terminals" },
            { BuiltInCategory.OST_CommunicationDevices, "Communication Devices" },
            { BuiltInCategory.OST_Ceilings, "Ceilings" },
            { BuiltInCategory.OST_ProjectInformation, "Project Information" },
            { BuiltInCategory.OST_MatchLine, "Matchline" },
            { BuiltInCategory.OST_ElectricalLoadClassifications, "Load Classifications" },
            { BuiltInCategory.OST_DetailComponents, "Detail Items" },
            { BuiltInCategory.OST_GenericModel, "Generic Models" },
            { BuiltInCategory.OST_Furniture, "Furniture" },
            { BuiltInCategory.OST_Viewports, "Viewports" },
            { BuiltInCategory.OST_TextNotes, "Text Notes" },
            { BuiltInCategory.OST_MechanicalEquipmentTags, "Mechanical Equipment Tags" },
        };
        internal static Category Get(BuiltInCategory bic) { return new Category(bic, Names[bic]); }
        /// <summary>A category by its BuiltInCategory name (OST_...) or its display name.</summary>
        internal static Category Find(string name)
        {
            BuiltInCategory bic;
            if (Enum.TryParse(name, out bic)) return Get(bic);
            var hit = Names.FirstOrDefault(n => n.Value == name);
            return hit.Value == null ? new Category(BuiltInCategory.INVALID, name) : Get(hit.Key);
        }
        public Category this[BuiltInCategory bic] { get { var c = Get(bic); c.doc = doc; return c; } }
        /// <summary>
        /// Besides a display name, this stub also takes a BuiltInCategory member name such as
        /// "OST_Walls", which Revit's indexer does not look up.
        /// </summary>
        public Category this[string name] { get { var c = Find(name); c.doc = doc; return c.BuiltInCategory == BuiltInCategory.INVALID ? null : c; } }
        /// <summary>
        /// Size and enumeration here cover only this fixed table, the same for every document;
        /// Revit counts and lists the categories of the document the Categories came from.
        /// </summary>
        public int Size { get { return Names.Count; } }
        public IEnumerator<Category> GetEnumerator() { return Names.Keys.Select(Get).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
