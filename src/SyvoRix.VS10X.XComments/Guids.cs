/*
 * Keeps each GUID as a constant string, which attribute arguments need, and as a Guid parsed once
 * for use at run time.
 */
namespace SyvoRix.VS10X.XComments
{
   using System;


   static class Guids
   {
       public const string guidCommentsExtenderPkgString = "254191E6-19C7-4E02-95D7-29B1D2DDA052";
       public const string guidVS10xCmdSetString         = "70052096-E95E-4FAA-8BA8-DE1B0EB21B62";

       public static readonly Guid guidCommentsExtenderPkg = new Guid(guidCommentsExtenderPkgString);
       public static readonly Guid guidVS10xCmdSet         = new Guid(guidVS10xCmdSetString);
   }
}
