<?xml version="1.0" encoding="utf-8"?>
<!-- Detailed report: every result and warning of the ROSAresult document (cReport.GenResults) as HTML tables.
     The templates in mode "L" give the headings; ROSADetailedZH/ES.xslt import this file and replace them.
     The Overview files import the Detailed file of their language and leave out the detail sections. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
<xsl:output method="html" encoding="utf-8"/>
<xsl:variable name="lang">en</xsl:variable>

<xsl:template match="/ROSAresult">
<html lang="{$lang}"><head><meta http-equiv="Content-Type" content="text/html; charset=utf-8"/>
<title><xsl:apply-templates select="/" mode="L"/> - <xsl:value-of select="@Name"/></title>
<style type="text/css">body{font:10pt Arial,sans-serif}h1{font-size:14pt}h2{font-size:12pt;border-bottom:2px solid #357}h3{font-size:10pt;margin:8px 0 2px}table{border-collapse:collapse}th,td{border:1px solid #999;padding:1px 5px;text-align:left}th{background:#e4ebf2}.n td{text-align:right}</style></head>
<body><h1><xsl:apply-templates select="/" mode="L"/> - <xsl:value-of select="@Name"/></h1>
<xsl:apply-templates select="*"/></body></html>
</xsl:template>

<xsl:template match="CaseHeader">
<table><xsl:for-each select="*[not(self::ImagePath)]"><tr><th><xsl:apply-templates select="." mode="L"/></th><td><xsl:value-of select="."/></td></tr></xsl:for-each></table>
<xsl:for-each select="ImagePath"><xsl:variable name="p" select="translate(.,'\','/')"/>
<p><img alt=""><xsl:attribute name="src">file://<xsl:if test="not(starts-with($p,'/'))">/</xsl:if><xsl:value-of select="$p"/></xsl:attribute></img></p></xsl:for-each>
</xsl:template>

<xsl:template match="Pass">
<h2><xsl:apply-templates select="." mode="L"/><xsl:if test="@HaveRecycle"> - <xsl:apply-templates select="@HaveRecycle" mode="L"/></xsl:if></h2>
<h3><xsl:apply-templates select="PassSummary" mode="L"/></h3>
<table class="n"><xsl:for-each select="PassSummary/*|MeanNetDrivingPressure|PassPower|SpecificEnergy"><tr><th><xsl:apply-templates select="." mode="L"/><xsl:if test="@ChemName!=''"> (<xsl:value-of select="@ChemName"/>)</xsl:if></th><td><xsl:value-of select="@Value"/></td><td><xsl:value-of select="@Units"/></td></tr></xsl:for-each></table>
<xsl:apply-templates select="StageSummary|PassStreams|DesignWarnings|SolubilityWarnings"/>
</xsl:template>

<xsl:template match="StageSummary">
<h3><xsl:apply-templates select="." mode="L"/></h3>
<table class="n"><tr><xsl:for-each select="Stage[1]/@Name|Stage[1]/@Element|Stage[1]/@NumberPV|Stage[1]/@NumberElements|Stage[1]/*[@Value]"><th><xsl:apply-templates select="." mode="L"/><xsl:if test="@Units!=''"> (<xsl:value-of select="@Units"/>)</xsl:if></th></xsl:for-each></tr>
<xsl:for-each select="Stage"><tr><xsl:for-each select="@Name|@Element|@NumberPV|@NumberElements|*/@Value"><td><xsl:value-of select="."/></td></xsl:for-each></tr></xsl:for-each></table>
<xsl:apply-templates select="Stage/ConcentrateImpurities"/>
</xsl:template>

<xsl:template match="ConcentrateImpurities">
<h3><xsl:apply-templates select=".." mode="L"/></h3>
<xsl:call-template name="grid"><xsl:with-param name="cols" select=".|../PermeateImpurities"/></xsl:call-template>
</xsl:template>

<xsl:template match="PassStreams">
<h3><xsl:apply-templates select="." mode="L"/></h3>
<xsl:call-template name="grid"><xsl:with-param name="cols" select="*"/></xsl:call-template>
</xsl:template>

<xsl:template match="DesignWarnings|SolubilityWarnings">
<h3><xsl:apply-templates select="." mode="L"/></h3>
<table><xsl:for-each select="Warning"><tr><td><xsl:apply-templates select="." mode="L"/></td></tr></xsl:for-each></table>
</xsl:template>

<xsl:template match="ScalingCalculations">
<h2><xsl:apply-templates select="." mode="L"/></h2>
<xsl:call-template name="grid"><xsl:with-param name="cols" select="*[not(self::Balance)]"/></xsl:call-template>
<xsl:for-each select="Balance"><h3><xsl:apply-templates select="." mode="L"/></h3><table><tr><td><xsl:value-of select="@Chem"/></td><td><xsl:value-of select="@Amount"/></td></tr></table></xsl:for-each>
</xsl:template>

<xsl:template match="PassElements">
<h2><xsl:apply-templates select="." mode="L"/></h2>
<xsl:for-each select="Stage[Element]"><h3><xsl:apply-templates select="." mode="L"/></h3>
<table class="n"><tr><xsl:for-each select="Element[1]/@*"><th><xsl:apply-templates select="." mode="L"/><xsl:apply-templates select="." mode="U"/></th></xsl:for-each></tr>
<xsl:for-each select="Element"><tr><xsl:for-each select="@*"><td><xsl:value-of select="."/></td></xsl:for-each></tr></xsl:for-each></table></xsl:for-each>
</xsl:template>

<!-- One column per node of $cols, one row per attribute name found in them (first found first). -->
<xsl:template name="grid"><xsl:param name="cols"/>
<table class="n"><tr><th/><xsl:for-each select="$cols"><th><xsl:apply-templates select="." mode="L"/><xsl:if test="@StreamNumber"><xsl:text> </xsl:text><xsl:value-of select="@StreamNumber"/></xsl:if></th></xsl:for-each></tr>
<xsl:for-each select="$cols/@*[name()!='StreamNumber']"><xsl:variable name="n" select="name()"/>
<xsl:if test="generate-id($cols[@*[name()=$n]][1])=generate-id(..)"><tr><th><xsl:apply-templates select="." mode="L"/><xsl:apply-templates select="." mode="U"/></th>
<xsl:for-each select="$cols"><td><xsl:value-of select="@*[name()=$n]"/></td></xsl:for-each></tr></xsl:if></xsl:for-each></table>
</xsl:template>

<!-- Units of columns whose nodes carry none -->
<xsl:template mode="U" match="@*"/>
<xsl:template mode="U" match="Element/@PermeateFlow|Element/@FeedFlow"> (<xsl:value-of select="../../@FlowUnit"/>)</xsl:template>
<xsl:template mode="U" match="Element/@PermeateTDS|Element/@FeedTDS"> (<xsl:value-of select="../../@TDSUnit"/>)</xsl:template>
<xsl:template mode="U" match="Element/@FeedPressure"> (<xsl:value-of select="../../@PressUnit"/>)</xsl:template>
<xsl:template mode="U" match="PassStreams/*/@Flow"> (<xsl:value-of select="../../../StageSummary/Stage[1]/FeedFlow/@Units"/>)</xsl:template>
<xsl:template mode="U" match="PassStreams/*/@Pressure"> (<xsl:value-of select="../../../StageSummary/Stage[1]/FeedPressure/@Units"/>)</xsl:template>
<xsl:template mode="U" match="PassStreams/*/@TDS"> (<xsl:value-of select="../../../StageSummary/Stage[1]/PermTDS/@Units"/>)</xsl:template>
<xsl:template mode="U" match="ConcentrateImpurities/@TDS|PermeateImpurities/@TDS"> (<xsl:value-of select="../../PermTDS/@Units"/>)</xsl:template>

<!-- Headings without a translation show the node name (solutes, pH, CO2); unknown warnings show key and parameters. -->
<xsl:template mode="L" match="*|@*"><xsl:value-of select="name()"/></xsl:template>
<xsl:template mode="L" match="Warning"><xsl:value-of select="."/><xsl:for-each select="@*"><xsl:text> </xsl:text><xsl:value-of select="."/></xsl:for-each></xsl:template>

<!-- Headings (English) -->
<xsl:template mode="L" match="/">Detailed report</xsl:template>
<xsl:template mode="L" match="ROSAVersion">Version</xsl:template>
<xsl:template mode="L" match="ProjectName">Project name</xsl:template>
<xsl:template mode="L" match="AnalysisBy">Prepared by</xsl:template>
<xsl:template mode="L" match="Company">Company</xsl:template>
<xsl:template mode="L" match="Case">Case</xsl:template>
<xsl:template mode="L" match="AnalysisDate">Date</xsl:template>
<xsl:template mode="L" match="ProjectInformation">Project information</xsl:template>
<xsl:template mode="L" match="Pass">Pass <xsl:value-of select="@Name"/></xsl:template>
<xsl:template mode="L" match="@HaveRecycle">with recirculation</xsl:template>
<xsl:template mode="L" match="PassSummary">Pass summary</xsl:template>
<xsl:template mode="L" match="HPPumpFlow">High pressure pump flow</xsl:template>
<xsl:template mode="L" match="FeedFlow|@FeedFlow">Feed flow</xsl:template>
<xsl:template mode="L" match="FeedPressure|@FeedPressure">Feed pressure</xsl:template>
<xsl:template mode="L" match="FoulingFactor">Fouling factor</xsl:template>
<xsl:template mode="L" match="ChemDose">Chemical dose</xsl:template>
<xsl:template mode="L" match="WaterType">Feed water type</xsl:template>
<xsl:template mode="L" match="TotalActiveArea">Total active area</xsl:template>
<xsl:template mode="L" match="NumberElements">Number of elements</xsl:template>
<xsl:template mode="L" match="PermeateFlow|PermFlow|@PermeateFlow">Permeate flow</xsl:template>
<xsl:template mode="L" match="BlendedPermeateFlow">Blended permeate flow</xsl:template>
<xsl:template mode="L" match="Recovery|@Recovery">Recovery</xsl:template>
<xsl:template mode="L" match="SystemRecovery">System recovery</xsl:template>
<xsl:template mode="L" match="FeedTemperature">Feed temperature</xsl:template>
<xsl:template mode="L" match="OsmoticPressureFeed">Feed osmotic pressure</xsl:template>
<xsl:template mode="L" match="OsmoticPressureConcentrate">Concentrate osmotic pressure</xsl:template>
<xsl:template mode="L" match="OsmoticPressureMean">Average osmotic pressure</xsl:template>
<xsl:template mode="L" match="FeedTDS|@FeedTDS">Feed TDS</xsl:template>
<xsl:template mode="L" match="SidestreamFlow">Side stream flow</xsl:template>
<xsl:template mode="L" match="SidestreamRatio">Side stream TDS ratio</xsl:template>
<xsl:template mode="L" match="AverageSystemFlux|AvgFlux">Average flux</xsl:template>
<xsl:template mode="L" match="MeanNetDrivingPressure">Average net driving pressure</xsl:template>
<xsl:template mode="L" match="PassPower">Power</xsl:template>
<xsl:template mode="L" match="SpecificEnergy">Specific energy</xsl:template>
<xsl:template mode="L" match="StageSummary">Stage summary</xsl:template>
<xsl:template mode="L" match="Stage">Stage <xsl:value-of select="@Name"/></xsl:template>
<xsl:template mode="L" match="Stage/@Name">Stage</xsl:template>
<xsl:template mode="L" match="Stage/@Element">Element type</xsl:template>
<xsl:template mode="L" match="@NumberPV">Pressure vessels</xsl:template>
<xsl:template mode="L" match="Stage/@NumberElements">Elements per vessel</xsl:template>
<xsl:template mode="L" match="RecircFlow">Recirculation flow</xsl:template>
<xsl:template mode="L" match="ConcFlow">Concentrate flow</xsl:template>
<xsl:template mode="L" match="ConcPress">Concentrate pressure</xsl:template>
<xsl:template mode="L" match="PermPress">Permeate pressure</xsl:template>
<xsl:template mode="L" match="BoostPress">Booster pressure</xsl:template>
<xsl:template mode="L" match="PermTDS|@PermeateTDS">Permeate TDS</xsl:template>
<xsl:template mode="L" match="ConcentrateImpurities|Concentrate">Concentrate</xsl:template>
<xsl:template mode="L" match="PermeateImpurities|Permeate">Permeate</xsl:template>
<xsl:template mode="L" match="PassStreams">Streams</xsl:template>
<xsl:template mode="L" match="RawFeed">Raw feed</xsl:template>
<xsl:template mode="L" match="InitialAdjustedFeed">Initial adjusted feed</xsl:template>
<xsl:template mode="L" match="AdjustedFeed">Adjusted feed</xsl:template>
<xsl:template mode="L" match="PassStreams/*[starts-with(name(),'Stream')]">Stream</xsl:template>
<xsl:template mode="L" match="@Flow">Flow</xsl:template>
<xsl:template mode="L" match="@Pressure">Pressure</xsl:template>
<xsl:template mode="L" match="@TDS">TDS</xsl:template>
<xsl:template mode="L" match="@Boron">Boron</xsl:template>
<xsl:template mode="L" match="DesignWarnings">Design warnings</xsl:template>
<xsl:template mode="L" match="SolubilityWarnings">Solubility warnings</xsl:template>
<xsl:template mode="L" match="ScalingCalculations">Scaling calculations</xsl:template>
<xsl:template mode="L" match="ScalingCalculations/Feed">Raw water</xsl:template>
<xsl:template mode="L" match="Pass2Concentrate">Concentrate, pass 2</xsl:template>
<xsl:template mode="L" match="@LSI">Langelier saturation index</xsl:template>
<xsl:template mode="L" match="@StiffDavis">Stiff &amp; Davis stability index</xsl:template>
<xsl:template mode="L" match="@IonStrength">Ionic strength</xsl:template>
<xsl:template mode="L" match="@CaSO4|@BaSO4|@SrSO4|@CaF2|@SiO2|@MgOH2"><xsl:value-of select="name()"/> (% saturation)</xsl:template>
<xsl:template mode="L" match="Balance">Ion added for charge balance</xsl:template>
<xsl:template mode="L" match="PassElements">Element details, pass <xsl:value-of select="@Name"/></xsl:template>
<xsl:template mode="L" match="Element/@Number">Element</xsl:template>
<xsl:template mode="L" match="Warning[.='-None-']">None</xsl:template>
<xsl:template mode="L" match="Warning[.='ElementRecoveryExceeded']">Element recovery of <xsl:value-of select="@P1"/> is above the limit of <xsl:value-of select="@P2"/><xsl:value-of select="@P3"/>.</xsl:template>
<xsl:template mode="L" match="Warning[.='FeedFlowExceeded']">Element feed flow of <xsl:value-of select="@P1"/> is above the limit of <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>.</xsl:template>
<xsl:template mode="L" match="Warning[.='PermeateFlowExceeded']">Element permeate flow of <xsl:value-of select="@P1"/> is above the limit of <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>.</xsl:template>
<xsl:template mode="L" match="Warning[.='ConcentrateTooLow']">Element concentrate flow of <xsl:value-of select="@P1"/> is below the limit of <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>.</xsl:template>
<xsl:template mode="L" match="Warning[.='FeedPressureExceeded']">Element feed pressure of <xsl:value-of select="@P1"/> is above the limit of <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>.</xsl:template>
<xsl:template mode="L" match="Warning[.='ElementObsolete']">Element <xsl:value-of select="@P1"/> is obsolete.</xsl:template>
<xsl:template mode="L" match="Warning[.='ZeroFlux']">At least one element has zero or negative permeate flow.</xsl:template>
<xsl:template mode="L" match="Warning[.='TempLow']">The feed temperature is at the lower limit.</xsl:template>
<xsl:template mode="L" match="Warning[.='TempHigh']">The feed temperature is at or above the upper design limit.</xsl:template>
<xsl:template mode="L" match="Warning[.='TempBeyondLimit']">The feed temperature is outside the allowed range.</xsl:template>
<xsl:template mode="L" match="Warning[.='LangelierHigh']">The concentrate Langelier saturation index is positive.</xsl:template>
<xsl:template mode="L" match="Warning[.='StiffDavisHigh']">The concentrate Stiff &amp; Davis stability index is positive.</xsl:template>
<xsl:template mode="L" match="Warning[.='SaturatedChem']"><xsl:value-of select="@P1"/> in the concentrate is above saturation (over 100%).</xsl:template>
<xsl:template mode="L" match="Warning[.='AntiscalantsRequired']">Antiscalant or another scale control measure is required.</xsl:template>
</xsl:stylesheet>
