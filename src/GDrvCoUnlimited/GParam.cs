using GBasic;

namespace GDrvCoUnlimited
{
    /// <summary>
    /// The settings of the coder that the dialog edits: reading (expired levels, infrared barcode),
    /// fast ejection and where tickets are recycled. Kept in [Param] of GDrvCoUnlimited.ini, or of
    /// a .cfg file saved from the dialog; a new GParam holds the defaults (all off).
    /// </summary>
    public class GParam
    {
        private const string Section = "Param";

        public bool DeleteExpiredLevels;
        public bool ReadInfraredBarCode;
        public bool HiSpeedEject;
        public bool RecycleUp;
        public bool RecycleFront;
        public bool RecycleStack1;
        public bool RecycleStack2;
        public bool RecycleStack3;

        public GParam()
        {
        }

        /// <summary>A key missing from the file keeps its default.</summary>
        public GParam(GConfig config)
        {
            bool notFound = false;
            config.ReadBoolean(Section, "DeleteExpiredLevels", false, ref DeleteExpiredLevels, ref notFound);
            config.ReadBoolean(Section, "ReadInfraredBarCode", false, ref ReadInfraredBarCode, ref notFound);
            config.ReadBoolean(Section, "HiSpeedEject", false, ref HiSpeedEject, ref notFound);
            config.ReadBoolean(Section, "RecycleUp", false, ref RecycleUp, ref notFound);
            config.ReadBoolean(Section, "RecycleFront", false, ref RecycleFront, ref notFound);
            config.ReadBoolean(Section, "RecycleStack1", false, ref RecycleStack1, ref notFound);
            config.ReadBoolean(Section, "RecycleStack2", false, ref RecycleStack2, ref notFound);
            config.ReadBoolean(Section, "RecycleStack3", false, ref RecycleStack3, ref notFound);
        }

        public void Save(GConfig config)
        {
            config.WriteBoolean(Section, "DeleteExpiredLevels", DeleteExpiredLevels);
            config.WriteBoolean(Section, "ReadInfraredBarCode", ReadInfraredBarCode);
            config.WriteBoolean(Section, "HiSpeedEject", HiSpeedEject);
            config.WriteBoolean(Section, "RecycleUp", RecycleUp);
            config.WriteBoolean(Section, "RecycleFront", RecycleFront);
            config.WriteBoolean(Section, "RecycleStack1", RecycleStack1);
            config.WriteBoolean(Section, "RecycleStack2", RecycleStack2);
            config.WriteBoolean(Section, "RecycleStack3", RecycleStack3);
        }

        /// <summary>True when expired tickets may be recycled to any place.</summary>
        internal bool AutoRecycle
        {
            get { return RecycleUp || RecycleFront || RecycleStack1 || RecycleStack2 || RecycleStack3; }
        }
    }
}
