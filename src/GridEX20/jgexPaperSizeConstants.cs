/*
 * Paper size codes run mostly from 1 to 41, plus jgexPSUser at 256; zero, the enum default, is not
 * a named member. The Guid attribute gives the enum a fixed COM identity. Values are not listed
 * strictly in numeric order.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("50B17E2F-13CF-416C-8297-B8CD68144551")]
    public enum jgexPaperSizeConstants
    {
        jgexPSLetter = 1,
        jgexPSLetterSmall = 2,
        jgexPSTabloid = 3,
        jgexPSLedger = 4,
        jgexPSLegal = 5,
        jgexPSStatement = 6,
        jgexPSExecutive = 7,
        jgexPSA3 = 8,
        jgexPSA4 = 9,
        jgexPSA4Small = 10,
        jgexPSA5 = 11,
        jgexPSB4 = 12,
        jgexPSB5 = 13,
        jgexPSFolio = 14,
        jgexPSQuarto = 15,
        jgexPS10x14 = 16,
        jgexPS11x17 = 17,
        jgexPSNote = 18,
        jgexPSEnv9 = 19,
        jgexPSEnv10 = 20,
        jgexPSEnv11 = 21,
        jgexPSEnv12 = 22,
        jgexPSEnv14 = 23,
        jgexPSCSheet = 24,
        jgexPSDSheet = 25,
        jgexPSESheet = 26,
        jgexPSEnvDL = 27,
        jgexPSEnvC3 = 29,
        jgexPSEnvC4 = 30,
        /// <summary>
        /// jgexPSEnvC5 is 28, between jgexPSEnvDL at 27 and jgexPSEnvC3 at 29, though it is
        /// declared after jgexPSEnvC4.
        /// </summary>
        jgexPSEnvC5 = 28,
        jgexPSEnvC6 = 31,
        jgexPSEnvC65 = 32,
        jgexPSEnvB4 = 33,
        jgexPSEnvB5 = 34,
        jgexPSEnvB6 = 35,
        jgexPSEnvItaly = 36,
        jgexPSEnvMonarch = 37,
        jgexPSEnvPersonal = 38,
        jgexPSFanfoldUS = 39,
        jgexPSFanfoldStdGerman = 40,
        jgexPSFanfoldLglGerman = 41,
        jgexPSUser = 256,
    }
}
