''' <summary>
''' Value types and Byte enums for spectrum analyzer work. PowerTimePair, SaTriggerType,
''' SpectrumAnalyzerDetector and TraceMode appear in ISpectrumAnalyzer signatures. The others cover
''' analyzer modes, digital modulation, input filters and reference sources. Each enum numbers its
''' members from 0 without gaps.
''' </summary>
Public Structure PowerTimePair
    Public TimeStamp As Double
    Public PowerLevel As Double
End Structure

Public Enum SaAnalyzerMode As Byte
    amSPECTRUM_ANALYZER = 0
    amVECTOR_ANALYZER_DIGITAL = 1
    amVECTOR_ANALYZER_ANALOG = 2
    amGSM_BTS = 3
    amGSM_MS = 4
End Enum

Public Enum SaDigitalModulation As Byte
    dmQPSK = 0
    dmPSK = 1
    dmMSK = 2
    dmQAM = 3
    dmFSK = 4
End Enum

Public Enum SaInputFilter As Byte
    ifOFF = 0
    ifRCOS = 1
    ifRRC = 2
    ifGAUS = 3
    ifB22 = 4
    ifB25 = 5
    ifB44 = 6
    ifQFM = 7
    ifFM95 = 8
    ifQFR = 9
    ifFR95 = 10
    ifQRM = 11
    ifRM95 = 12
    ifQRR = 13
    ifRR95 = 14
    ifA25F = 15
    ifEMES = 16
    ifEREF = 17
End Enum

Public Enum SaReferenceSource As Byte
    rsINTERNAL = 0
    rsEXTERNAL = 1
End Enum

Public Enum SaTriggerType As Byte
    ttFREE_RUN = 0
    ttVIDEO = 1
    ttEXTERNAL = 2
End Enum

Public Enum SpectrumAnalyzerDetector As Byte
    AUTO_PEAK = 0
    MAX_PEAK = 1
    MIN_PEAK = 2
    SAMPLE = 3
    RMS = 4
    AVERAGE = 5
    QUASI_PEAK = 6
End Enum

Public Enum TraceMode As Byte
    tmCLEARWRITE = 0
    tmVIEW = 1
    tmAVERAGE = 2
    tmBLANK = 3
    tmMAXHOLD = 4
    tmMINHOLD = 5
    tmINVALID = 6
End Enum
