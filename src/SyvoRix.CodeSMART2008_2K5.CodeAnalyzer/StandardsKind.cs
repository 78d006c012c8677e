namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    /// <summary>
    /// An enumeration that holds significant problems in regards to Design Guidelines.
    /// </summary>
    internal enum StandardsKind
    {
        /// <summary>
        /// Values are stored as the integer kind of a problem in the Standards category, so
        /// existing numbers should not change; new kinds go at the end.
        /// </summary>
        TypeInheritanceSuffix = 0,
        InterfacePrefix = 1,
        TypeNamingHabbit = 2,
        DeclarationSize = 3,
        EnumItemsPrefix = 4,
        EventHandlersRecommendedSignature = 5,
        SerializationConsistency = 6,
        VBTypeCharactersUsage = 7,
        PropertiesInsteadMethods = 8,
        ConstructorInAbstractTypes = 9,
        ProtectedVirtualInSealedTypes = 10,
        StaticInGenericTypes = 11,
        EnumsZeroValue = 12,
        /// <summary>
        /// A kind that AnalyzerWrapper excuses for implementors and that no engine reports.
        /// </summary>
        ParamersOrMethodsShouldNotHaveUnderscoreInName = 100
    }
}
