<%@ Application Inherits="AccessibilityTester.Global" %>
