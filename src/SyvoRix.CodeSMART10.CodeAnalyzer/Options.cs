/*
 * Loads the code analyzer's settings into static fields that the analysis code reads.
 * Options.GetOptions reads the operation scope from the "CodeAnalyzer" settings section. It then
 * calls the GetOptions of DeadCode, CodeComplexity, Standards, Optimization and PotentialProblems
 * in that order, each reading on/off flags from its own subsection. Every flag is ANDed with its
 * group's "_Analyze" master flag or with a parent flag, so switching a parent off switches its
 * children off. CodeComplexity and Standards then overwrite built-in numeric limits with rows of
 * the AnalysisOptions table, and Standards loads enabled name/suffix pairs from the TypeSuffix
 * table.
 */
using System;
using VBDAO = DAO;
using VsWebSite;
using EnvDTE80;
using EnvDTE;
using VSLangProj;
using DraraRen;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    static class Options
    {
        /// <summary>
        /// Scope of an analysis run, set from the numeric "Scope" setting. It is assigned only for
        /// the codes 0, 1, 3, 4 and 6. Any other stored value leaves it as it was, which on the
        /// first call is default(OperationScope).
        /// </summary>
        internal static OperationScope Scope;

        /// <summary>
        /// Entry point for reloading all options; everything is reread on each call, and appHKCU is
        /// passed unchanged to each category.
        /// </summary>
        internal static void GetOptions(CAppSettings appHKCU)
        {
            // GetSetting takes section, key and default by ref, so they must be variables. That is
            // why key is reassigned for each lookup instead of passing literals.
            string section = "CodeAnalyzer";
            string key = "";
            key = "Scope";
            // Passed as the default for this lookup; a returned 1 maps to scopeDocument below.
            object defaultValue = 1;
            int intSetting = System.Convert.ToInt32(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
            // The codes are not contiguous: 2 and 5 have no branch. So a stored 5 reaches none of
            // the branches and Scope keeps its previous value, while a stored 6 gives
            // scopeSolutionFolder.
            if (intSetting == 0)
            {
                Scope = OperationScope.scopeMethod;
            }
            else if (intSetting == 1)
            {
                Scope = OperationScope.scopeDocument;
            }
            else if (intSetting == 3)
            {
                Scope = OperationScope.scopeProject;
            }
            else if (intSetting == 4)
            {
                Scope = OperationScope.scopeSolution;
            }
            else if (intSetting == 6)
            {
                Scope = OperationScope.scopeSolutionFolder;
            }
            // The categories load in this fixed order. An exception in one, for example from a
            // database read in CodeComplexity or Standards, propagates out of this method, and the
            // categories after it are not reloaded.
            DeadCode.GetOptions(appHKCU);
            CodeComplexity.GetOptions(appHKCU);
            Standards.GetOptions(appHKCU);
            Optimization.GetOptions(appHKCU);
            PotentialProblems.GetOptions(appHKCU);
        }

        /// <summary>
        /// Values equal the OptionID column of the AnalysisOptions table. CodeComplexity handles
        /// IDs 1 to 6 and 8, and Standards handles 7 (VariableNameSize). Both loops compare by
        /// converting each member to its int value.
        /// </summary>
        private enum EOptions
        {
            WithObjectCalls = 1,
            MethodParams = 2,
            TypeMembers = 3,
            MethodStatements = 4,
            CyclomaticComplexity = 5,
            LoopConditionTests = 6,
            VariableNameSize = 7,
            NestedDepth = 8,
        }

        /// <summary>
        /// Flags for dead-code checks, read from the "CodeAnalyzer\DeadCode" subsection. Analyze is
        /// the group switch, and every other field is false whenever it is false.
        /// </summary>
        internal static class DeadCode
        {
            public static bool Analyze;
            public static bool Local;
            public static bool Param;
            public static bool TypeField;
            public static bool API;
            public static bool Method;
            public static bool Prop;
            public static bool Event;
            public static bool Enum;
            public static bool Struct;
            public static bool Delegate;
            public static bool Class;
            public static bool Interface;
            public static bool TrueFalseConditions;

            /// <summary>
            /// Reads _Analyze first because every later flag is ANDed with it. All 14 lookups pass
            /// 1 as their default.
            /// </summary>
            public static void GetOptions(CAppSettings appHKCU)
            {
                // Category sections nest under "CodeAnalyzer" with a backslash separator; each
                // category's GetOptions reads only its own section.
                string section = "CodeAnalyzer\\DeadCode";
                string key = "";
                key = "_Analyze";
                // Reset before every lookup because it is passed by ref, so each key starts from
                // its own default.
                object defaultValue = (1);
                Analyze = System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "API";
                defaultValue = (1);
                // && short-circuits: when Analyze is false, GetSetting is not called for this key
                // and API is false whatever is stored. Example: _Analyze = 0 and API = 1 gives API
                // false.
                API = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "Method";
                defaultValue = (1);
                Method = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "Local";
                defaultValue = (1);
                Local = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "TypeField";
                defaultValue = (1);
                TypeField = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "Class";
                defaultValue = (1);
                Class = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "Delegate";
                defaultValue = (1);
                Delegate = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "Enum";
                defaultValue = (1);
                Enum = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "Event";
                defaultValue = (1);
                Event = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "Interface";
                defaultValue = (1);
                Interface = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "Param";
                defaultValue = (1);
                Param = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "Prop";
                defaultValue = (1);
                Prop = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "Struct";
                defaultValue = (1);
                Struct = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "TrueFalseConditions";
                defaultValue = (1);
                TrueFalseConditions = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
            }
        }

        /// <summary>
        /// Flags and numeric limits for complexity checks. Each bool-and-int pair, such as
        /// CyclomaticComplexity with CyclomaticComplexityValue, is an on/off flag plus the limit it
        /// uses. The ints come from constants and the AnalysisOptions table, not from the settings
        /// section.
        /// </summary>
        internal static class CodeComplexity
        {
            public static bool Analyze;
            public static bool NoFunctionality;
            public static bool NoFunctionalityReportConstructors;
            public static bool NoFunctionalityReportProperties;
            public static bool EmptyStructureBlocks;
            public static bool EmptyStructureBlocksReportDefaultCase;
            public static bool WithBlockNecessity;
            /// <summary>
            /// Limit paired with WithBlockNecessity; it is set to 2 and then overwritten by a row
            /// with OptionID 1 (WithObjectCalls).
            /// </summary>
            public static int WithBlockNecessityUsageCount;
            public static bool ConstructorConsistency;
            public static bool ConstructorConsistencyReportNoFieldAssignmentOrBaseCall;
            public static bool MethodParameterCount;
            public static int MethodParameterCountValue;
            public static bool TypeMemberCount;
            public static int TypeMemberCountValue;
            public static bool CyclomaticComplexity;
            public static int CyclomaticComplexityValue;
            public static bool MethodLineCount;
            public static int MethodLineCountValue;
            public static bool BlockConditionComplexity;
            public static int BlockConditionComplexityValue;
            public static bool NestedBlocks;
            public static int NestedBlocksValue;
            public static bool NestedBlocksTryCatchFinally;


            /// <summary>
            /// Reads the flags first, then sets each limit to a built-in value, then lets database
            /// rows override those limits. The built-in values are reassigned on every call, so a
            /// limit whose row has left the table returns to its built-in value on the next load.
            /// </summary>
            public static void GetOptions(CAppSettings appHKCU)
            {
                string section = "CodeAnalyzer\\CodeComplexity";
                string key = "";

                key = "_Analyze";
                object defaultValue = (1);
                Analyze = System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "NoFunctionality";
                defaultValue = (1);
                NoFunctionality = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "NoFunctionalityReportConstructors";
                defaultValue = (0);
                // Child options are ANDed with their parent flag rather than with Analyze. The
                // parent already includes Analyze, so a child is true only when Analyze, the
                // parent and its own key are all true. Example: NoFunctionality off makes both
                // NoFunctionalityReport flags false.
                NoFunctionalityReportConstructors = NoFunctionality && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "NoFunctionalityReportProperties";
                defaultValue = (0);
                NoFunctionalityReportProperties = NoFunctionality && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "EmptyStructureBlocks";
                defaultValue = (1);
                EmptyStructureBlocks = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "EmptyStructureBlocksReportDefaultCase";
                defaultValue = (0);
                EmptyStructureBlocksReportDefaultCase = EmptyStructureBlocks && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "WithBlockNecessity";
                defaultValue = (1);
                WithBlockNecessity = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                WithBlockNecessityUsageCount = 2;
                key = "ConstructorConsistency";
                defaultValue = (0);
                ConstructorConsistency = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "ConstructorConsistencyReportNoFieldAssignmentOrBaseCall";
                defaultValue = (1);
                // The parent ConstructorConsistency defaults to 0 while this child defaults to 1.
                // So the child takes effect only once the parent key itself is switched on.
                ConstructorConsistencyReportNoFieldAssignmentOrBaseCall = ConstructorConsistency && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "MethodParameterCount";
                defaultValue = (0);
                MethodParameterCount = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                // Kept only if no AnalysisOptions row has OptionID 2 (MethodParams).
                MethodParameterCountValue = 10;
                key = "TypeMemberCount";
                defaultValue = (1);
                TypeMemberCount = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                TypeMemberCountValue = 30;
                key = "CyclomaticComplexity";
                defaultValue = (1);
                CyclomaticComplexity = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                // Example: a row with OptionID 5 and OptionValue 25 replaces this 20 with 25; with
                // no such row it stays 20.
                CyclomaticComplexityValue = 20;
                key = "MethodLineCount";
                defaultValue = (1);
                MethodLineCount = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                MethodLineCountValue = 75;
                key = "BlockConditionComplexity";
                defaultValue = (1);
                BlockConditionComplexity = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                BlockConditionComplexityValue = 5;
                key = "NestedBlocks";
                defaultValue = (1);
                NestedBlocks = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                NestedBlocksValue = 4;
                key = "NestedBlocksTryCatchFinally";
                defaultValue = (0);
                // The explicit Analyze test is already implied by NestedBlocks. The flag needs
                // NestedBlocks on and its own key set, and its key defaults to 0.
                NestedBlocksTryCatchFinally = Analyze && NestedBlocks && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));

                // Declared outside the try so the finally block can close it. It stays null if
                // OpenRecordset throws, and the null test there then skips Close.
                VBDAO.Recordset rsDB = null;
                try
                {
                    // Reads rows for OperationID 1 only, each an OptionID/OptionValue pair.
                    // Standards runs the same query again and picks out a different ID.
                    rsDB = Globals.DAOWrapper.OpenRecordset(Utils.DBTeam, "SELECT * FROM AnalysisOptions WHERE OperationID = 1", VBDAO.RecordsetTypeEnum.dbOpenSnapshot);
                    try
                    {
                        // DAO raises an error from MoveFirst on an empty recordset. Swallowing it
                        // lets the EOF test end the loop at once, with every limit left at its
                        // built-in value.
                        rsDB.MoveFirst();
                    }
                    catch
                    {
                    }
                    // Every row is visited. When two rows share an OptionID the later one wins,
                    // since each match simply overwrites the field.
                    while (!rsDB.EOF)
                    {
                        // Rows whose ID matches no branch below, such as OptionID 7, are read and
                        // then ignored.
                        int optionID = System.Convert.ToInt32(rsDB.Fields["OptionID"].Value);
                        int optionValue = System.Convert.ToInt32(rsDB.Fields["OptionValue"].Value);
                        // Each branch converts the EOptions member to int before comparing. For
                        // example, EOptions.CyclomaticComplexity becomes 5, so a row with OptionID
                        // 5 sets CyclomaticComplexityValue.
                        if (optionID == Convert.ToInt32(Options.EOptions.CyclomaticComplexity))
                        {
                            CodeComplexity.CyclomaticComplexityValue = optionValue;
                        }
                        else if (optionID == Convert.ToInt32(Options.EOptions.LoopConditionTests))
                        {
                            // LoopConditionTests (ID 6) feeds BlockConditionComplexityValue, and
                            // MethodStatements (ID 4) feeds MethodLineCountValue. The names
                            // differ, so go by this mapping when adding rows.
                            CodeComplexity.BlockConditionComplexityValue = optionValue;
                        }
                        else if (optionID == Convert.ToInt32(Options.EOptions.MethodParams))
                        {
                            CodeComplexity.MethodParameterCountValue = optionValue;
                        }
                        else if (optionID == Convert.ToInt32(Options.EOptions.MethodStatements))
                        {
                            CodeComplexity.MethodLineCountValue = optionValue;
                        }
                        else if (optionID == Convert.ToInt32(Options.EOptions.TypeMembers))
                        {
                            CodeComplexity.TypeMemberCountValue = optionValue;
                        }
                        else if (optionID == Convert.ToInt32(Options.EOptions.WithObjectCalls))
                        {
                            CodeComplexity.WithBlockNecessityUsageCount = optionValue;
                        }
                        else if (optionID == Convert.ToInt32(Options.EOptions.NestedDepth))
                        {
                            CodeComplexity.NestedBlocksValue = optionValue;
                        }
                        // Must stay at the end of every pass; this loop has no break, so every
                        // path through the body reaches it.
                        rsDB.MoveNext();
                    }
                }
                finally
                {
                    // Runs on success and on any exception from the query or the field reads. The
                    // exception itself is not caught here and reaches Options.GetOptions.
                    if (!(rsDB == null))
                    {
                        rsDB.Close(); rsDB = null;
                    }
                }
            }
        }

        /// <summary>
        /// Naming and declaration standards. Besides flags and DeclarationSizeValue, it holds the
        /// TypeNames and TypeSuffixes lists loaded from the TypeSuffix table.
        /// </summary>
        internal static class Standards
        {
            public static bool Analyze;
            public static bool TypeInheritanceSuffix;
            public static bool InterfacePrefix;
            public static bool TypeNamingHabbit;
            public static bool DeclarationSize;
            public static bool DeclarationSizeReportForInitializer;
            public static int DeclarationSizeValue;
            public static bool EnumItemsPrefix;
            public static bool EventHandlersRecommendedSignature;
            public static bool SerializationConsistency;
            public static bool VBTypeCharactersUsage;
            public static bool PropertiesInsteadMethods;
            public static bool ConstructorInAbstractTypes;
            public static bool ProtectedVirtualInSealedTypes;
            public static bool StaticInGenericTypes;
            public static bool EnumsZeroValue;
            /// <summary>
            /// Parallel lists: TypeSuffixes[i] is the suffix read from the same TypeSuffix row as
            /// TypeNames[i]. Both are replaced with new lists on every GetOptions call.
            /// </summary>
            public static System.Collections.ArrayList TypeNames;
            public static System.Collections.ArrayList TypeSuffixes;

            /// <summary>
            /// Runs three phases in order: flags from "CodeAnalyzer\Standards", then
            /// DeclarationSizeValue from AnalysisOptions, then the type suffix pairs. Each database
            /// phase opens and closes its own recordset.
            /// </summary>
            public static void GetOptions(CAppSettings appHKCU)
            {
                string section = "CodeAnalyzer\\Standards";
                string key = "";

                key = "_Analyze";
                object defaultValue = (1);
                Analyze = System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "TypeInheritanceSuffix";
                defaultValue = (1);
                TypeInheritanceSuffix = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "InterfacePrefix";
                defaultValue = (1);
                InterfacePrefix = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "TypeNamingHabbit";
                defaultValue = (1);
                TypeNamingHabbit = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "DeclarationSize";
                defaultValue = (1);
                DeclarationSize = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "DeclarationSizeReportForInitializer";
                defaultValue = (0);
                // Child of DeclarationSize with a default of 0; it is true only when Analyze,
                // DeclarationSize and this key are all set.
                DeclarationSizeReportForInitializer = DeclarationSize && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                // Built-in limit, replaced by the first AnalysisOptions row with OptionID 7
                // (VariableNameSize).
                DeclarationSizeValue = 3;
                key = "EnumItemsPrefix";
                defaultValue = (1);
                EnumItemsPrefix = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "EventHandlersRecommendedSignature";
                defaultValue = (1);
                EventHandlersRecommendedSignature = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "SerializationConsistency";
                defaultValue = (1);
                SerializationConsistency = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "VBTypeCharactersUsage";
                defaultValue = (0);
                VBTypeCharactersUsage = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "PropertiesInsteadMethods";
                defaultValue = (1);
                PropertiesInsteadMethods = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "ConstructorInAbstractTypes";
                defaultValue = (1);
                ConstructorInAbstractTypes = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "ProtectedVirtualInSealedTypes";
                defaultValue = (1);
                ProtectedVirtualInSealedTypes = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "StaticInGenericTypes";
                defaultValue = (1);
                StaticInGenericTypes = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "EnumsZeroValue";
                defaultValue = (1);
                EnumsZeroValue = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));

                VBDAO.Recordset rsDB = null;
                try
                {
                    rsDB = Globals.DAOWrapper.OpenRecordset(Utils.DBTeam, "SELECT * FROM AnalysisOptions WHERE OperationID = 1", VBDAO.RecordsetTypeEnum.dbOpenSnapshot);
                    try
                    {
                        rsDB.MoveFirst();
                    }
                    catch
                    {
                    }
                    while (!rsDB.EOF)
                    {
                        int optionID = System.Convert.ToInt32(rsDB.Fields["OptionID"].Value);
                        int optionValue = System.Convert.ToInt32(rsDB.Fields["OptionValue"].Value);
                        // Only ID 7 matters here. The break stops at the first matching row, so
                        // unlike the CodeComplexity loop, a later duplicate row does not win.
                        if (optionID == Convert.ToInt32(Options.EOptions.VariableNameSize))
                        {
                            Standards.DeclarationSizeValue = optionValue;
                            // Leaving through break skips MoveNext, but the finally block still
                            // closes the recordset.
                            break;
                        }
                        rsDB.MoveNext();
                    }
                }
                finally
                {
                    if (!(rsDB == null))
                    {
                        rsDB.Close(); rsDB = null;
                    }
                }

                // Created before the query, so if the query fails the lists are empty rather than
                // keeping the previous call's entries.
                TypeNames = new System.Collections.ArrayList();
                TypeSuffixes = new System.Collections.ArrayList();
                rsDB = null;
                try
                {
                    // Loads only rows with Enabled = True, in the order the snapshot returns them.
                    rsDB = Globals.DAOWrapper.OpenRecordset(Utils.DBTeam, "SELECT * FROM TypeSuffix WHERE Enabled = True", VBDAO.RecordsetTypeEnum.dbOpenSnapshot);
                    try
                    {
                        rsDB.MoveFirst();
                    }
                    catch
                    {
                    }
                    while (!rsDB.EOF)
                    {
                        // Both casts happen before either Add. So a row whose cast fails adds to
                        // neither list, and the two lists keep the same length.
                        string name = (string)rsDB.Fields["Name"].Value;
                        string suffix = (string)rsDB.Fields["Suffix"].Value;
                        TypeNames.Add(name);
                        TypeSuffixes.Add(suffix);
                        rsDB.MoveNext();
                    }
                }
                finally
                {
                    if (!(rsDB == null))
                    {
                        rsDB.Close(); rsDB = null;
                    }
                }

            }
        }

        /// <summary>
        /// Optimization checks, all defaulting to 1. StringConcatenationReportInLoopOnly is the
        /// only child flag and needs StringConcatenation.
        /// </summary>
        internal static class Optimization
        {
            public static bool Analyze;
            public static bool StringConcatenation;
            public static bool StringConcatenationReportInLoopOnly;
            public static bool VBSpecificReplaceUsage;
            public static bool ThrowException;
            public static bool ObjectConstructionInLoop;
            public static bool GCCollectCalls;
            public static bool LocalConstValueHidesFieldConstValue;
            public static bool ConstInsteadLiteral;
            public static bool LocalConstantsPromoting;
            public static bool IndependentConditionInLoop;
            public static bool ReDimInLoop;

            /// <summary>
            /// Reads 12 keys from "CodeAnalyzer\Optimization" and touches no database.
            /// </summary>
            public static void GetOptions(CAppSettings appHKCU)
            {
                string section = "CodeAnalyzer\\Optimization";
                string key = "";

                key = "_Analyze";
                object defaultValue = (1);
                Analyze = System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "StringConcatenation";
                defaultValue = (1);
                StringConcatenation = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "StringConcatenationReportInLoopOnly";
                defaultValue = (1);
                // Example: a stored StringConcatenation of 0 makes this false even though this key
                // defaults to 1.
                StringConcatenationReportInLoopOnly = StringConcatenation && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "VBSpecificReplaceUsage";
                defaultValue = (1);
                VBSpecificReplaceUsage = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "ThrowException";
                defaultValue = (1);
                ThrowException = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "ObjectConstructionInLoop";
                defaultValue = (1);
                ObjectConstructionInLoop = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "GCCollectCalls";
                defaultValue = (1);
                GCCollectCalls = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "LocalConstValueHidesFieldConstValue";
                defaultValue = (1);
                LocalConstValueHidesFieldConstValue = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "ConstInsteadLiteral";
                defaultValue = (1);
                ConstInsteadLiteral = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "LocalConstantsPromoting";
                defaultValue = (1);
                LocalConstantsPromoting = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "IndependentConditionInLoop";
                defaultValue = (1);
                IndependentConditionInLoop = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "ReDimInLoop";
                defaultValue = (1);
                ReDimInLoop = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
            }
        }

        /// <summary>
        /// Potential-problem checks. The two child flags, PublicFieldsReportStatics and
        /// LocalsHideTypeMembersReportParameters, depend on PublicFields and LocalsHideTypeMembers.
        /// </summary>
        internal static class PotentialProblems
        {
            public static bool Analyze;
            public static bool OptionalParametersInPublics;
            public static bool PublicFields;
            public static bool PublicFieldsReportStatics;
            public static bool LocalsHideTypeMembers;
            public static bool LocalsHideTypeMembersReportParameters;
            public static bool StringInitialization;
            public static bool IfConditionAssignment;
            public static bool DefaultCaseMissing;
            public static bool ReturnInsteadExitFunction;
            public static bool EqualsGetHashCode;
            public static bool StaticObjectFields;
            public static bool MethodPropertyConflict;
            public static bool AtributeUsagePresence;
            public static bool VBSpecificFunctions;

            /// <summary>
            /// Reads 15 keys from "CodeAnalyzer\PotentialProblems" and touches no database. Three
            /// keys default to 0: PublicFieldsReportStatics, LocalsHideTypeMembersReportParameters
            /// and StaticObjectFields.
            /// </summary>
            public static void GetOptions(CAppSettings appHKCU)
            {
                string section = "CodeAnalyzer\\PotentialProblems";
                string key = "";

                key = "_Analyze";
                object defaultValue = (1);
                Analyze = System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "OptionalParametersInPublics";
                defaultValue = (1);
                OptionalParametersInPublics = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "PublicFields";
                defaultValue = (1);
                PublicFields = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "PublicFieldsReportStatics";
                defaultValue = (0);
                PublicFieldsReportStatics = PublicFields && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "LocalsHideTypeMembers";
                defaultValue = (1);
                LocalsHideTypeMembers = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "LocalsHideTypeMembersReportParameters";
                defaultValue = (0);
                LocalsHideTypeMembersReportParameters = LocalsHideTypeMembers && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "StringInitialization";
                defaultValue = (1);
                StringInitialization = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "IfConditionAssignment";
                defaultValue = (1);
                IfConditionAssignment = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "DefaultCaseMissing";
                defaultValue = (1);
                DefaultCaseMissing = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "ReturnInsteadExitFunction";
                defaultValue = (1);
                ReturnInsteadExitFunction = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "EqualsGetHashCode";
                defaultValue = (1);
                EqualsGetHashCode = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "StaticObjectFields";
                defaultValue = (0);
                StaticObjectFields = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "MethodPropertyConflict";
                defaultValue = (1);
                MethodPropertyConflict = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                // The key string is spelled exactly as the field, "AtributeUsagePresence".
                // Renaming it would read a different stored setting.
                key = "AtributeUsagePresence";
                defaultValue = (1);
                AtributeUsagePresence = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
                key = "VBSpecificFunctions";
                defaultValue = (1);
                VBSpecificFunctions = Analyze && System.Convert.ToBoolean(appHKCU.GetSetting(ref section, ref key, ref defaultValue));
            }
        }
    }
}
