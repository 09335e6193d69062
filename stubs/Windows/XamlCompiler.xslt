<?xml version="1.0" encoding="utf-8"?>
<!-- Stand-in for the XAML compiler: writes the partial class that Windows generates for a .xaml file. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml">
  <xsl:output method="text" encoding="utf-8"/>
  <xsl:template match="/*">
    <xsl:text>&lt;Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated&gt;
Partial Class </xsl:text><xsl:value-of select="@x:Class"/>
    <!-- Elements inside property elements, such as VisualStateManager.VisualStateGroups, get no field. -->
    <xsl:for-each select=".//*[@x:Name][not(ancestor::*[contains(local-name(), '.')])]">
      <xsl:text>
    Friend WithEvents </xsl:text><xsl:value-of select="@x:Name"/>
      <xsl:text> As Global.Windows.UI.Xaml.Controls.</xsl:text><xsl:value-of select="local-name()"/>
    </xsl:for-each>
    <xsl:text>

    Public Sub InitializeComponent()
        Global.Windows.UI.Xaml.Application.LoadComponent(Me, New Global.System.Uri("ms-appx:///</xsl:text><xsl:value-of select="@x:Class"/><xsl:text>.xaml"))
    End Sub</xsl:text>
    <xsl:if test="local-name() = 'Application'">
      <xsl:text>

    Shared Sub Main()
        Global.Windows.UI.Xaml.Application.Start(Function() New </xsl:text><xsl:value-of select="@x:Class"/><xsl:text>())
    End Sub</xsl:text>
    </xsl:if>
    <xsl:text>
End Class
</xsl:text>
  </xsl:template>
</xsl:stylesheet>
