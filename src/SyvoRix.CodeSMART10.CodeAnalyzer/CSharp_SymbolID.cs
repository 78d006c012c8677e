/*
 * Caches the numeric IDs that Grammar gives to named C# grammar symbols, so analysis code can
 * compare a node's symbol against a static int instead of looking up a name string each time.
 * InitData must run before any field is read. Until then every field holds 0; after it, each field
 * holds whatever Grammar.GetSymbolID returned for its name.
 */
using System;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
internal static class CSharp_SymbolID
{
/// <summary>
/// Guards InitData so the lookups run only once. Nothing in this class sets it back to false, so
/// later calls never repeat the lookups.
/// </summary>
private static bool m_initialized = false;

/// <summary>
/// One field per grammar symbol, each written only by InitData. Most fields are looked up by the
/// grammar's snake_case name, e.g. DeclarationStatement as "declaration_statement".
/// QualRefExpression, QualRefFirstTerm and QualRefTerm are looked up under their own names
/// unchanged.
/// </summary>
public static int Statement;
public static int QualRefExpression;
public static int QualRefFirstTerm;
public static int QualRefTerm;
public static int DeclarationStatement; 
public static int PrimaryExpression; 
public static int VariableDeclarator; 
public static int VariableDeclarators; 
public static int LocalVariableDeclaration; 
public static int LocalConstantDeclaration; 
public static int ArgumentList; 
public static int BooleanExpression;
public static int JumpStatement;
public static int ReturnStatement;
public static int Block;
public static int IfStatement;
public static int ElseIfStatement;
public static int ElseStatement;
public static int WhileStatement;
public static int DoStatement;
public static int ForStatement;
public static int ForEachStatement;
public static int TryStatement;
public static int CatchStatement;
/// <summary>
/// Declared between the catch and finally fields but assigned near the end of InitData. Neither the
/// order of declaration nor the order of assignment affects the result.
/// </summary>
public static int ConcatenationAssignment;
public static int FinallyStatement;
public static int CheckedStatement;
public static int UncheckedStatement;
public static int LockStatement;
public static int UsingStatement;
public static int UnsafeStatement;
public static int FixedStatement;
public static int SwitchStatement;
public static int SpecialOperator;
public static int Literal;
public static int VariableInitializer;
public static int ForInitializer;
public static int Type;
public static int EmbeddedStatement;
public static int Expression;
public static int ExpressionStatement;
public static int StatementExpression;
public static int NewExpression;
/// <summary>
/// Can be called any number of times; only the first call does the lookups, and every later call
/// returns at once.
/// </summary>
public static void InitData()
{
if (m_initialized)
return;
// The flag is raised before the first lookup rather than after the last. So a later call returns
// at once whatever happened during this one.
m_initialized = true;
Statement = Grammar.GetSymbolID("statement");						
QualRefExpression = Grammar.GetSymbolID("QualRefExpression");
QualRefFirstTerm = Grammar.GetSymbolID("QualRefFirstTerm");
QualRefTerm = Grammar.GetSymbolID("QualRefTerm");
DeclarationStatement = Grammar.GetSymbolID("declaration_statement");
PrimaryExpression = Grammar.GetSymbolID("primary_expression");
VariableDeclarator = Grammar.GetSymbolID("variable_declarator");
VariableDeclarators = Grammar.GetSymbolID("variable_declarators");
LocalVariableDeclaration = Grammar.GetSymbolID("local_variable_declaration");
LocalConstantDeclaration = Grammar.GetSymbolID("local_constant_declaration");
ArgumentList = Grammar.GetSymbolID("argument_list");
BooleanExpression = Grammar.GetSymbolID("boolean_expression");
JumpStatement = Grammar.GetSymbolID("jump_statement");
ReturnStatement = Grammar.GetSymbolID("return_statement");
Block = Grammar.GetSymbolID("block");
IfStatement = Grammar.GetSymbolID("if_statement");
ElseIfStatement = Grammar.GetSymbolID("else_if_statement");
ElseStatement = Grammar.GetSymbolID("else_statement");
WhileStatement = Grammar.GetSymbolID("while_statement");
DoStatement = Grammar.GetSymbolID("do_statement");
ForStatement = Grammar.GetSymbolID("for_statement");
ForEachStatement = Grammar.GetSymbolID("foreach_statement");
TryStatement = Grammar.GetSymbolID("try_statement");
CatchStatement = Grammar.GetSymbolID("catch_statement");
FinallyStatement = Grammar.GetSymbolID("finally_statement");
CheckedStatement = Grammar.GetSymbolID("checked_statement");
UncheckedStatement = Grammar.GetSymbolID("unchecked_statement");
LockStatement = Grammar.GetSymbolID("lock_statement");
UsingStatement = Grammar.GetSymbolID("using_statement");
UnsafeStatement = Grammar.GetSymbolID("unsafe_statement");
FixedStatement = Grammar.GetSymbolID("fixed_statement");
SwitchStatement = Grammar.GetSymbolID("switch_statement");
SpecialOperator = Grammar.GetSymbolID("special_operator");
Literal = Grammar.GetSymbolID("literal");
VariableInitializer = Grammar.GetSymbolID("variable_initializer");
ForInitializer = Grammar.GetSymbolID("for_initializer");
Type = Grammar.GetSymbolID("type");
ConcatenationAssignment = Grammar.GetSymbolID("concatenation_assignment");
EmbeddedStatement = Grammar.GetSymbolID("embedded_statement");
Expression = Grammar.GetSymbolID("expression");
ExpressionStatement = Grammar.GetSymbolID("expression_statement");
StatementExpression = Grammar.GetSymbolID("statement_expression");
NewExpression = Grammar.GetSymbolID("new_expression");
}
}
}
