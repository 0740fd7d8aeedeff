// Stand-in for MahApps.Metro.IconPacks (the library is not served): only the icon controls and the Kind
// values that ReflexClient uses. The real packs ship a path for every Kind; this one has no art, so
// every Kind maps to an empty path (a blank placeholder): the icons take space and draw nothing.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Markup;
using ControlzEx;

[assembly: XmlnsDefinition("http://metro.mahapps.com/winfx/xaml/iconpacks", "MahApps.Metro.IconPacks")]
[assembly: XmlnsPrefix("http://metro.mahapps.com/winfx/xaml/iconpacks", "iconPacks")]

namespace MahApps.Metro.IconPacks
{
    /// <summary>
    /// Each icon control hands ControlzEx's PackIconBase a factory that maps every value of its
    /// Kind enum to an empty path, read through Enum.GetValues; Distinct drops values shared by two
    /// names so that ToDictionary cannot fail on a repeated key.
    /// </summary>
    internal static class BlankIconData
    {
        public static IDictionary<TKind, string> For<TKind>()
        {
            return Enum.GetValues(typeof(TKind)).Cast<TKind>().Distinct().ToDictionary(k => k, k => string.Empty);
        }
    }

    public class PackIconMaterial : PackIconBase<PackIconMaterialKind>
    {
        public PackIconMaterial() : base(BlankIconData.For<PackIconMaterialKind>) { }
    }

    public class PackIconMaterialLight : PackIconBase<PackIconMaterialLightKind>
    {
        public PackIconMaterialLight() : base(BlankIconData.For<PackIconMaterialLightKind>) { }
    }

    public class PackIconFontAwesome : PackIconBase<PackIconFontAwesomeKind>
    {
        public PackIconFontAwesome() : base(BlankIconData.For<PackIconFontAwesomeKind>) { }
    }

    public class PackIconModern : PackIconBase<PackIconModernKind>
    {
        public PackIconModern() : base(BlankIconData.For<PackIconModernKind>) { }
    }

    public class PackIconOcticons : PackIconBase<PackIconOcticonsKind>
    {
        public PackIconOcticons() : base(BlankIconData.For<PackIconOcticonsKind>) { }
    }

    public class PackIconEntypo : PackIconBase<PackIconEntypoKind>
    {
        public PackIconEntypo() : base(BlankIconData.For<PackIconEntypoKind>) { }
    }

    public class PackIconSimpleIcons : PackIconBase<PackIconSimpleIconsKind>
    {
        public PackIconSimpleIcons() : base(BlankIconData.For<PackIconSimpleIconsKind>) { }
    }

    public enum PackIconMaterialKind
    {
        None, Account, AccountMultiple, AccountOff, BugOutline, Cancel, Check, CheckboxBlankCircle,
        CheckboxBlankCircleOutline, ClockAlert, Close, Database, File, FileExcelBox, FileImage, FilePdfBox,
        FileWordBox, HelpCircle, Hexagram, Logout, Minus, PackageVariant, Paperclip, Plus, PlusThick
    }

    public enum PackIconMaterialLightKind { None }

    public enum PackIconFontAwesomeKind { None, AddressBookSolid, ChartPieSolid, CogsSolid, TaskSolid }

    public enum PackIconModernKind { None, ApplianceConfiguration, Calendar, Calendar2Edit, ServerInternet }

    public enum PackIconOcticonsKind { None, Tools }

    public enum PackIconEntypoKind { None, Users }

    public enum PackIconSimpleIconsKind { None }
}
