<?xml version="1.0" encoding="utf-8"?>
<!-- Detailed report with Chinese (Simplified) headings: the layout is that of ROSADetailedEN.xslt, whose mode "L" templates this file replaces. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
<xsl:import href="ROSADetailedEN.xslt"/>
<xsl:variable name="lang">zh-CN</xsl:variable>
<xsl:template mode="L" match="/">详细报告</xsl:template>
<xsl:template mode="L" match="ROSAVersion">版本</xsl:template>
<xsl:template mode="L" match="ProjectName">项目名称</xsl:template>
<xsl:template mode="L" match="AnalysisBy">设计者</xsl:template>
<xsl:template mode="L" match="Company">公司</xsl:template>
<xsl:template mode="L" match="Case">方案</xsl:template>
<xsl:template mode="L" match="AnalysisDate">日期</xsl:template>
<xsl:template mode="L" match="ProjectInformation">项目说明</xsl:template>
<xsl:template mode="L" match="Pass">第 <xsl:value-of select="@Name"/> 级</xsl:template>
<xsl:template mode="L" match="@HaveRecycle">含循环</xsl:template>
<xsl:template mode="L" match="PassSummary">级汇总</xsl:template>
<xsl:template mode="L" match="HPPumpFlow">高压泵流量</xsl:template>
<xsl:template mode="L" match="FeedFlow|@FeedFlow">进水流量</xsl:template>
<xsl:template mode="L" match="FeedPressure|@FeedPressure">进水压力</xsl:template>
<xsl:template mode="L" match="FoulingFactor">污染因子</xsl:template>
<xsl:template mode="L" match="ChemDose">加药量</xsl:template>
<xsl:template mode="L" match="WaterType">进水类型</xsl:template>
<xsl:template mode="L" match="TotalActiveArea">总有效膜面积</xsl:template>
<xsl:template mode="L" match="NumberElements">元件数量</xsl:template>
<xsl:template mode="L" match="PermeateFlow|PermFlow|@PermeateFlow">产水流量</xsl:template>
<xsl:template mode="L" match="BlendedPermeateFlow">混合产水流量</xsl:template>
<xsl:template mode="L" match="Recovery|@Recovery">回收率</xsl:template>
<xsl:template mode="L" match="SystemRecovery">系统回收率</xsl:template>
<xsl:template mode="L" match="FeedTemperature">进水温度</xsl:template>
<xsl:template mode="L" match="OsmoticPressureFeed">进水渗透压</xsl:template>
<xsl:template mode="L" match="OsmoticPressureConcentrate">浓水渗透压</xsl:template>
<xsl:template mode="L" match="OsmoticPressureMean">平均渗透压</xsl:template>
<xsl:template mode="L" match="FeedTDS|@FeedTDS">进水TDS</xsl:template>
<xsl:template mode="L" match="SidestreamFlow">侧流流量</xsl:template>
<xsl:template mode="L" match="SidestreamRatio">侧流TDS比</xsl:template>
<xsl:template mode="L" match="AverageSystemFlux|AvgFlux">平均通量</xsl:template>
<xsl:template mode="L" match="MeanNetDrivingPressure">平均净驱动压力</xsl:template>
<xsl:template mode="L" match="PassPower">功率</xsl:template>
<xsl:template mode="L" match="SpecificEnergy">单位能耗</xsl:template>
<xsl:template mode="L" match="StageSummary">段汇总</xsl:template>
<xsl:template mode="L" match="Stage">第 <xsl:value-of select="@Name"/> 段</xsl:template>
<xsl:template mode="L" match="Stage/@Name">段</xsl:template>
<xsl:template mode="L" match="Stage/@Element">元件型号</xsl:template>
<xsl:template mode="L" match="@NumberPV">压力容器数</xsl:template>
<xsl:template mode="L" match="Stage/@NumberElements">每支压力容器元件数</xsl:template>
<xsl:template mode="L" match="RecircFlow">循环流量</xsl:template>
<xsl:template mode="L" match="ConcFlow">浓水流量</xsl:template>
<xsl:template mode="L" match="ConcPress">浓水压力</xsl:template>
<xsl:template mode="L" match="PermPress">产水压力</xsl:template>
<xsl:template mode="L" match="BoostPress">增压压力</xsl:template>
<xsl:template mode="L" match="PermTDS|@PermeateTDS">产水TDS</xsl:template>
<xsl:template mode="L" match="ConcentrateImpurities|Concentrate">浓水</xsl:template>
<xsl:template mode="L" match="PermeateImpurities|Permeate">产水</xsl:template>
<xsl:template mode="L" match="PassStreams">物流</xsl:template>
<xsl:template mode="L" match="RawFeed">原水</xsl:template>
<xsl:template mode="L" match="InitialAdjustedFeed">初始调节后进水</xsl:template>
<xsl:template mode="L" match="AdjustedFeed">调节后进水</xsl:template>
<xsl:template mode="L" match="PassStreams/*[starts-with(name(),'Stream')]">物流</xsl:template>
<xsl:template mode="L" match="@Flow">流量</xsl:template>
<xsl:template mode="L" match="@Pressure">压力</xsl:template>
<xsl:template mode="L" match="@TDS">TDS</xsl:template>
<xsl:template mode="L" match="@Boron">硼</xsl:template>
<xsl:template mode="L" match="DesignWarnings">设计警告</xsl:template>
<xsl:template mode="L" match="SolubilityWarnings">溶解度警告</xsl:template>
<xsl:template mode="L" match="ScalingCalculations">结垢计算</xsl:template>
<xsl:template mode="L" match="ScalingCalculations/Feed">原水</xsl:template>
<xsl:template mode="L" match="Pass2Concentrate">第二级浓水</xsl:template>
<xsl:template mode="L" match="@LSI">朗格利尔饱和指数</xsl:template>
<xsl:template mode="L" match="@StiffDavis">斯蒂夫-戴维斯稳定指数</xsl:template>
<xsl:template mode="L" match="@IonStrength">离子强度</xsl:template>
<xsl:template mode="L" match="@CaSO4|@BaSO4|@SrSO4|@CaF2|@SiO2|@MgOH2"><xsl:value-of select="name()"/>（饱和度 %）</xsl:template>
<xsl:template mode="L" match="Balance">电荷平衡补加离子</xsl:template>
<xsl:template mode="L" match="PassElements">第 <xsl:value-of select="@Name"/> 级元件详细数据</xsl:template>
<xsl:template mode="L" match="Element/@Number">元件</xsl:template>
<xsl:template mode="L" match="Warning[.='-None-']">无</xsl:template>
<xsl:template mode="L" match="Warning[.='ElementRecoveryExceeded']">元件 <xsl:value-of select="@P1"/> 的回收率超过限值 <xsl:value-of select="@P2"/><xsl:value-of select="@P3"/>。</xsl:template>
<xsl:template mode="L" match="Warning[.='FeedFlowExceeded']">元件 <xsl:value-of select="@P1"/> 的进水流量超过限值 <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>。</xsl:template>
<xsl:template mode="L" match="Warning[.='PermeateFlowExceeded']">元件 <xsl:value-of select="@P1"/> 的产水流量超过限值 <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>。</xsl:template>
<xsl:template mode="L" match="Warning[.='ConcentrateTooLow']">元件 <xsl:value-of select="@P1"/> 的浓水流量低于限值 <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>。</xsl:template>
<xsl:template mode="L" match="Warning[.='FeedPressureExceeded']">元件 <xsl:value-of select="@P1"/> 的进水压力超过限值 <xsl:value-of select="@P2"/>&#160;<xsl:value-of select="@P3"/>。</xsl:template>
<xsl:template mode="L" match="Warning[.='ElementObsolete']">元件 <xsl:value-of select="@P1"/> 已淘汰。</xsl:template>
<xsl:template mode="L" match="Warning[.='ZeroFlux']">至少有一支元件的产水流量为零或负值。</xsl:template>
<xsl:template mode="L" match="Warning[.='TempLow']">进水温度处于下限。</xsl:template>
<xsl:template mode="L" match="Warning[.='TempHigh']">进水温度达到或超过设计上限。</xsl:template>
<xsl:template mode="L" match="Warning[.='TempBeyondLimit']">进水温度超出允许范围。</xsl:template>
<xsl:template mode="L" match="Warning[.='LangelierHigh']">浓水朗格利尔饱和指数为正值。</xsl:template>
<xsl:template mode="L" match="Warning[.='StiffDavisHigh']">浓水斯蒂夫-戴维斯稳定指数为正值。</xsl:template>
<xsl:template mode="L" match="Warning[.='SaturatedChem']">浓水中 <xsl:value-of select="@P1"/> 超过饱和（大于 100%）。</xsl:template>
<xsl:template mode="L" match="Warning[.='AntiscalantsRequired']">需要投加阻垢剂或采取其他防垢措施。</xsl:template>
</xsl:stylesheet>
