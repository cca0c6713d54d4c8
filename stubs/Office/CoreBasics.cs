// Stand-in for the Office object model: Microsoft.Office.Core's shared pieces (LanguageSettings,
// DocumentProperties, the Mso* enumerations with Office's values) used by this project's add-in and reports.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;

namespace Microsoft.Office.Core
{
    public enum MsoAppLanguageID { msoLanguageIDInstall = 1, msoLanguageIDUI = 2, msoLanguageIDHelp = 3, msoLanguageIDExeMode = 4, msoLanguageIDUIPrevious = 5 }
    public enum MsoDocProperties { msoPropertyTypeNumber = 1, msoPropertyTypeBoolean = 2, msoPropertyTypeDate = 3, msoPropertyTypeString = 4, msoPropertyTypeFloat = 5 }
    public enum MsoTriState { msoTrue = -1, msoFalse = 0, msoCTrue = 1, msoTriStateToggle = -3, msoTriStateMixed = -2 }
    public enum MsoGradientStyle
    {
        msoGradientHorizontal = 1, msoGradientVertical = 2, msoGradientDiagonalUp = 3, msoGradientDiagonalDown = 4,
        msoGradientFromCorner = 5, msoGradientFromTitle = 6, msoGradientFromCenter = 7, msoGradientMixed = -2
    }
    public enum MsoPresetTexture
    {
        msoPresetTextureMixed = -2, msoTexturePapyrus = 1, msoTextureCanvas = 2, msoTextureDenim = 3, msoTextureWovenMat = 4,
        msoTextureWaterDroplets = 5, msoTexturePaperBag = 6, msoTextureFishFossil = 7, msoTextureSand = 8,
        msoTextureGreenMarble = 9, msoTextureWhiteMarble = 10, msoTextureBrownMarble = 11, msoTextureGranite = 12,
        msoTextureNewsprint = 13, msoTextureRecycledPaper = 14, msoTextureParchment = 15, msoTextureStationery = 16,
        msoTextureBlueTissuePaper = 17, msoTexturePinkTissuePaper = 18, msoTexturePurpleMesh = 19, msoTextureBouquet = 20,
        msoTextureCork = 21, msoTextureWalnut = 22, msoTextureOak = 23, msoTextureMediumWood = 24
    }

    /// <summary>Application.LanguageSettings: the UI/install/help language is the current UI culture's LCID
    /// (OFFICE_STUB_LCID overrides it).</summary>
    public class LanguageSettings
    {
        public int LanguageID(MsoAppLanguageID Id)
        {
            string s = Environment.GetEnvironmentVariable("OFFICE_STUB_LCID");
            if (!string.IsNullOrEmpty(s) && int.TryParse(s, out int l)) return l;
            int lcid = CultureInfo.CurrentUICulture.LCID;
            return lcid == 127 || lcid == 4096 ? 1033 : lcid;
        }
        public int get_LanguageID(MsoAppLanguageID Id) => LanguageID(Id);
        public bool LanguagePreferredForEditing(int lid) => lid == LanguageID(MsoAppLanguageID.msoLanguageIDUI);
    }

    public class DocumentProperty
    {
        public string Name { get; set; }
        public object Value { get; set; }
        public MsoDocProperties Type { get; set; }
        public bool LinkToContent { get; set; }
        public string LinkSource { get; set; }
        public void Delete() { Owner?.List.Remove(this); }
        internal DocumentProperties Owner;
    }

    /// <summary>CustomDocumentProperties / BuiltinDocumentProperties: named values kept with the document.</summary>
    public class DocumentProperties : IEnumerable
    {
        internal readonly List<DocumentProperty> List = new List<DocumentProperty>();
        public int Count => List.Count;
        [IndexerName("Item")]
        public DocumentProperty this[object Index]
        {
            get
            {
                if (Index is string s)
                {
                    var p = List.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase));
                    if (p == null) throw new ArgumentException("Invalid procedure call or argument: no property '" + s + "'");
                    return p;
                }
                return List[Convert.ToInt32(Index) - 1];
            }
        }
        public DocumentProperty Add(string Name, bool LinkToContent, object Type = null, object Value = null, object LinkSource = null)
        {
            var old = List.FirstOrDefault(x => string.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase));
            if (old != null) List.Remove(old);
            var p = new DocumentProperty
            {
                Name = Name, LinkToContent = LinkToContent, Value = Value, Owner = this,
                Type = Type == null || Type is System.Reflection.Missing ? MsoDocProperties.msoPropertyTypeString : (MsoDocProperties)Convert.ToInt32(Type),
                LinkSource = LinkSource as string
            };
            List.Add(p);
            return p;
        }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }
}
