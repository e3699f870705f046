<?xml version="1.0" encoding="utf-8"?>
<!-- Detailed report with Spanish headings: the layout is that of ROSADetailedEN.xslt, whose mode "L" templates this file replaces. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
<xsl:import href="ROSADetailedEN.xslt"/>
<xsl:variable name="lang">es</xsl:variable>
<xsl:template mode="L" match="/">Informe detallado</xsl:template>
<xsl:template mode="L" match="ROSAVersion">Versión</xsl:template>
<xsl:template mode="L" match="ProjectName">Nombre del proyecto</xsl:template>
<xsl:template mode="L" match="AnalysisBy">Preparado por</xsl:template>
<xsl:template mode="L" match="Company">Empresa</xsl:template>
<xsl:template mode="L" match="Case">Caso</xsl:template>
<xsl:template mode="L" match="AnalysisDate">Fecha</xsl:template>
<xsl:template mode="L" match="ProjectInformation">Información del proyecto</xsl:template>
<xsl:template mode="L" match="Pass">Paso <xsl:value-of select="@Name"/></xsl:template>
<xsl:template mode="L" match="@HaveRecycle">con recirculación</xsl:template>
<xsl:template mode="L" match="PassSummary">Resumen del paso</xsl:template>
<xsl:template mode="L" match="HPPumpFlow">Caudal de la bomba de alta presión</xsl:template>
<xsl:template mode="L" match="FeedFlow|@FeedFlow">Caudal de alimentación</xsl:template>
<xsl:template mode="L" match="FeedPressure|@FeedPressure">Presión de alimentación</xsl:template>
<xsl:template mode="L" match="FoulingFactor">Factor de ensuciamiento</xsl:template>
<xsl:template mode="L" match="ChemDose">Dosis de producto químico</xsl:template>
<xsl:template mode="L" match="WaterType">Tipo de agua de alimentación</xsl:template>
<xsl:template mode="L" match="TotalActiveArea">Área activa total</xsl:template>
<xsl:template mode="L" match="NumberElements">Número de elementos</xsl:template>
<xsl:template mode="L" match="PermeateFlow|PermFlow|@PermeateFlow">Caudal de permeado</xsl:template>
<xsl:template mode="L" match="BlendedPermeateFlow">Caudal de permeado mezclado</xsl:template>
<xsl:template mode="L" match="Recovery|@Recovery">Recuperación</xsl:template>
<xsl:template mode="L" match="SystemRecovery">Recuperación del sistema</xsl:template>
<xsl:template mode="L" match="FeedTemperature">Temperatura de alimentación</xsl:template>
<xsl:template mode="L" match="OsmoticPressureFeed">Presión osmótica de alimentación</xsl:template>
<xsl:template mode="L" match="OsmoticPressureConcentrate">Presión osmótica del concentrado</xsl:template>
<xsl:template mode="L" match="OsmoticPressureMean">Presión osmótica media</xsl:template>
<xsl:template mode="L" match="FeedTDS|@FeedTDS">SDT de alimentación</xsl:template>
<xsl:template mode="L" match="SidestreamFlow">Caudal de la corriente lateral</xsl:template>
<xsl:template mode="L" match="SidestreamRatio">Relación de SDT de la corriente lateral</xsl:template>
<xsl:template mode="L" match="AverageSystemFlux|AvgFlux">Flujo medio</xsl:template>
<xsl:template mode="L" match="MeanNetDrivingPressure">Presión motriz neta media</xsl:template>
<xsl:template mode="L" match="PassPower">Potencia</xsl:template>
<xsl:template mode="L" match="SpecificEnergy">Energía específica</xsl:template>
<xsl:template mode="L" match="StageSummary">Resumen de etapas</xsl:template>
<xsl:template mode="L" match="Stage">Etapa <xsl:value-of select="@Name"/></xsl:template>
<xsl:template mode="L" match="Stage/@Name">Etapa</xsl:template>
<xsl:template mode="L" match="Stage/@Element">Tipo de elemento</xsl:template>
<xsl:template mode="L" match="@NumberPV">Recipientes a presión</xsl:template>
<xsl:template mode="L" match="Stage/@NumberElements">Elementos por recipiente</xsl:template>
<xsl:template mode="L" match="RecircFlow">Caudal de recirculación</xsl:template>
<xsl:template mode="L" match="ConcFlow">Caudal de concentrado</xsl:template>
<xsl:template mode="L" match="ConcPress">Presión del concentrado</xsl:template>
<xsl:template mode="L" match="PermPress">Presión del permeado</xsl:template>
<xsl:template mode="L" match="BoostPress">Presión de refuerzo</xsl:template>
<xsl:template mode="L" match="PermTDS|@PermeateTDS">SDT del permeado</xsl:template>
<xsl:template mode="L" match="ConcentrateImpurities|Concentrate">Concentrado</xsl:template>
<xsl:template mode="L" match="PermeateImpurities|Permeate">Permeado</xsl:template>
<xsl:template mode="L" match="PassStreams">Corrientes</xsl:template>
<xsl:template mode="L" match="RawFeed">Agua bruta</xsl:template>
<xsl:template mode="L" match="InitialAdjustedFeed">Alimentación ajustada inicial</xsl:template>
<xsl:template mode="L" match="AdjustedFeed">Alimentación ajustada</xsl:template>
<xsl:template mode="L" match="PassStreams/*[starts-with(name(),'Stream')]">Corriente</xsl:template>
<xsl:template mode="L" match="@Flow">Caudal</xsl:template>
<xsl:template mode="L" match="@Pressure">Presión</xsl:template>
<xsl:template mode="L" match="@TDS">SDT</xsl:template>
<xsl:template mode="L" match="@Boron">Boro</xsl:template>
<xsl:template mode="L" match="DesignWarnings">Advertencias de diseño</xsl:template>
<xsl:template mode="L" match="SolubilityWarnings">Advertencias de solubilidad</xsl:template>
<xsl:template mode="L" match="ScalingCalculations">Cálculos de incrustación</xsl:template>
<xsl:template mode="L" match="ScalingCalculations/Feed">Agua bruta</xsl:template>
<xsl:template mode="L" match="Pass2Concentrate">Concentrado, paso 2</xsl:template>
<xsl:template mode="L" match="@LSI">Índice de saturación de Langelier</xsl:template>
<xsl:template mode="L" match="@StiffDavis">Índice de estabilidad de Stiff y Davis</xsl:template>
<xsl:template mode="L" match="@IonStrength">Fuerza iónica</xsl:template>
<xsl:template mode="L" match="@CaSO4|@BaSO4|@SrSO4|@CaF2|@SiO2|@MgOH2"><xsl:value-of select="name()"/> (% de saturación)</xsl:template>
<xsl:template mode="L" match="Balance">Ion añadido para el balance de cargas</xsl:template>
<xsl:template mode="L" match="PassElements">Detalle de elementos, paso <xsl:value-of select="@Name"/></xsl:template>
<xsl:template mode="L" match="Element/@Number">Elemento</xsl:template>
<xsl:template mode="L" match="Warning[.='-None-']">Ninguna</xsl:template>
<xsl:template mode="L" match="Warning[.='ElementRecoveryExceeded']">La recuperación del elemento <xsl:value-of select="@P1"/> supera el límite de <xsl:value-of select="@P2"/><xsl:value-of select="@P3"/>.</xsl:template>
<xsl:template mode="L" match="Warning[.='FeedFlowExceeded']">El caudal de alimentación del elemento <xsl:value-of select="@P1"/> supera el límite de <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>.</xsl:template>
<xsl:template mode="L" match="Warning[.='PermeateFlowExceeded']">El caudal de permeado del elemento <xsl:value-of select="@P1"/> supera el límite de <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>.</xsl:template>
<xsl:template mode="L" match="Warning[.='ConcentrateTooLow']">El caudal de concentrado del elemento <xsl:value-of select="@P1"/> es inferior al límite de <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>.</xsl:template>
<xsl:template mode="L" match="Warning[.='FeedPressureExceeded']">La presión de alimentación del elemento <xsl:value-of select="@P1"/> supera el límite de <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>.</xsl:template>
<xsl:template mode="L" match="Warning[.='ElementObsolete']">El elemento <xsl:value-of select="@P1"/> está obsoleto.</xsl:template>
<xsl:template mode="L" match="Warning[.='ZeroFlux']">Al menos un elemento tiene un caudal de permeado nulo o negativo.</xsl:template>
<xsl:template mode="L" match="Warning[.='TempLow']">La temperatura de alimentación está en el límite inferior.</xsl:template>
<xsl:template mode="L" match="Warning[.='TempHigh']">La temperatura de alimentación está en el límite superior de diseño o por encima.</xsl:template>
<xsl:template mode="L" match="Warning[.='TempBeyondLimit']">La temperatura de alimentación está fuera del intervalo permitido.</xsl:template>
<xsl:template mode="L" match="Warning[.='LangelierHigh']">El índice de saturación de Langelier del concentrado es positivo.</xsl:template>
<xsl:template mode="L" match="Warning[.='StiffDavisHigh']">El índice de estabilidad de Stiff y Davis del concentrado es positivo.</xsl:template>
<xsl:template mode="L" match="Warning[.='SaturatedChem']"><xsl:value-of select="@P1"/> en el concentrado supera la saturación (más del 100%).</xsl:template>
<xsl:template mode="L" match="Warning[.='AntiscalantsRequired']">Se requiere antiincrustante u otra medida de control de incrustaciones.</xsl:template>
</xsl:stylesheet>
