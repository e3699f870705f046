<?xml version="1.0" encoding="utf-8"?>
<!-- Overview report: the Detailed report of the same language without the streams, stage concentrations, scaling and element details. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
<xsl:import href="ROSADetailedEN.xslt"/>
<xsl:template match="PassStreams|ConcentrateImpurities|ScalingCalculations|PassElements"/>
<xsl:template mode="L" match="/">Overview report</xsl:template>
</xsl:stylesheet>
