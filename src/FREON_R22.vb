Public Class FREON_R22
    ' R22 saturation properties, one row per whole degree from -20 to 70 C, computed for this
    ' project with our own evaluator from published equations: thermodynamics from the Helmholtz
    ' equation of state of Kamei, Beyerlein & Jacobsen, IJT 16 (1995) 1155; viscosity from the
    ' extended-corresponding-states model of Klein, McLinden & Laesecke, Int. J. Refrig. 20 (1997)
    ' 208 and thermal conductivity from McLinden, Klein & Perkins, Int. J. Refrig. 23 (2000) 43
    ' (R134a reference fluid: Tillner-Roth & Baehr 1994 EOS, Huber et al. 2003 viscosity, Perkins
    ' et al. 2000 conductivity), coefficients as published (also in CoolProp's MIT-licensed fluid
    ' files). IIR reference state (h = 200 kJ/kg, s = 1 kJ/kg K for saturated liquid at 0 C).
    '
    ' Row layout and logic are those of FREON_R134a.vb (pure fluid, one pressure, 14 columns in
    ' 10-character fields: T, P (MPa), liquid and vapour density (kg/m3), enthalpy (kJ/kg),
    ' entropy (kJ/kg K), cp (kJ/kg K), conductivity (mW/m K), viscosity (uPa s)), made a Public
    ' Class with a Public Shared Sub; the table stops at 70, so the range checks use 70. The
    ' design-pressure limit must let the TempMax search find a row with P*10 - 1 >= PreMax; the
    ' last row (70) reaches 2.9974 * 10 - 1 = 28.97, below the R134a sibling's 32 (and R407C's
    ' 34), so the limit is 28 (R417A's), the highest sibling limit the table satisfies. The fixed
    ' TempMax for design pressures under 10 is 26, the last whole degree whose pressure * 10 - 1
    ' stays below 10 (the rule behind the sibling's 42).

    ''' <summary>
    ''' Fills ARI with R22 saturation properties from the table below. HeatOrCool = 2 reads
    ''' properties at TE, the pressure slope toward TE + 1, the design pressure from TE + 5 and
    ''' the liquid enthalpy at TU. Any other value reads properties at TE, the slope toward TE -
    ''' 1, and superheat up to TU. PressFreon, PsPrj, TsPrj and publicPrezzi.ExtraPED are not
    ''' declared here, so their values outlive the call.
    ''' </summary>
    Public Shared Sub R22_ThermCaract(ByRef ARI As AriType.Aridata)

        Dim CondLiq, CpGas, CpLiq As Single
        Dim FreonDataMaa, FreonDataUp, FreonDataUM, FreonDataPs, FreonDataUMa As String
        Dim EntLiq, EntGas, EntLiqU, TempEMin, DensGas, DensLiq, TempUMax, PressSat, PressSatUp, PresLoop As Single

        ' There is one row per whole degree, from -20 (index 1) to 70 (index 91). The row for
        ' temperature T is rArray(T + 21); index 0 and 92 to 150 stay Nothing. Mid reads fields by
        ' character position, not by splitting on commas, so every row must keep the exact layout:
        ' temperature at 1, then fields at 11, 21, 31, 41, 51, 61, 71, 81, 91, 101, 111, 121 and 131.
        ' A six-character read drops the last digit of a seven-character entry, so 0.24531 reads as
        ' 0.2453.
        Dim rArray(150) As String
        rArray(1) = "-20.00  , 0.24531 , 1346.5 ,  10.790 ,  177.04 ,  397.06 ,  0.91347 , 1.7826 ,  1.1227 ,  0.66502 , 103.77 ,  8.1556 ,  274.18 ,  10.564"
        rArray(2) = "-19.00  , 0.25491 , 1343.4 ,  11.189 ,  178.17 ,  397.49 ,  0.91789 , 1.7808 ,  1.1246 ,  0.66825 , 103.32 ,  8.2127 ,  271.26 ,  10.605"
        rArray(3) = "-18.00  , 0.26479 , 1340.3 ,  11.599 ,  179.30 ,  397.91 ,  0.92229 , 1.7791 ,  1.1266 ,  0.67152 , 102.86 ,  8.2703 ,  268.39 ,  10.645"
        rArray(4) = "-17.00  , 0.27496 , 1337.1 ,  12.021 ,  180.43 ,  398.33 ,  0.92668 , 1.7774 ,  1.1287 ,  0.67484 , 102.41 ,  8.3283 ,  265.55 ,  10.685"
        rArray(5) = "-16.00  , 0.28543 , 1334.0 ,  12.455 ,  181.56 ,  398.75 ,  0.93107 , 1.7757 ,  1.1307 ,  0.67820 , 101.95 ,  8.3866 ,  262.75 ,  10.726"
        rArray(6) = "-15.00  , 0.29620 , 1330.8 ,  12.901 ,  182.70 ,  399.16 ,  0.93544 , 1.7740 ,  1.1328 ,  0.68161 , 101.50 ,  8.4454 ,  259.99 ,  10.766"
        rArray(7) = "-14.00  , 0.30728 , 1327.6 ,  13.359 ,  183.83 ,  399.57 ,  0.93980 , 1.7723 ,  1.1350 ,  0.68507 , 101.05 ,  8.5046 ,  257.26 ,  10.806"
        rArray(8) = "-13.00  , 0.31867 , 1324.4 ,  13.830 ,  184.97 ,  399.98 ,  0.94416 , 1.7706 ,  1.1372 ,  0.68857 , 100.59 ,  8.5642 ,  254.56 ,  10.847"
        rArray(9) = "-12.00  , 0.33038 , 1321.2 ,  14.314 ,  186.11 ,  400.39 ,  0.94850 , 1.7690 ,  1.1394 ,  0.69212 , 100.14 ,  8.6242 ,  251.90 ,  10.887"
        rArray(10) = "-11.00  , 0.34242 , 1318.0 ,  14.811 ,  187.26 ,  400.80 ,  0.95284 , 1.7674 ,  1.1417 ,  0.69573 , 99.686 ,  8.6847 ,  249.27 ,  10.928"
        rArray(11) = "-10.00  , 0.35479 , 1314.7 ,  15.322 ,  188.40 ,  401.20 ,  0.95717 , 1.7658 ,  1.1439 ,  0.69938 , 99.234 ,  8.7457 ,  246.68 ,  10.969"
        rArray(12) = "-9.000  , 0.36749 , 1311.5 ,  15.846 ,  189.55 ,  401.60 ,  0.96149 , 1.7642 ,  1.1463 ,  0.70308 , 98.781 ,  8.8071 ,  244.11 ,  11.009"
        rArray(13) = "-8.000  , 0.38054 , 1308.2 ,  16.384 ,  190.70 ,  401.99 ,  0.96580 , 1.7627 ,  1.1487 ,  0.70684 , 98.329 ,  8.8691 ,  241.58 ,  11.050"
        rArray(14) = "-7.000  , 0.39394 , 1304.9 ,  16.937 ,  191.86 ,  402.38 ,  0.97010 , 1.7611 ,  1.1511 ,  0.71065 , 97.878 ,  8.9315 ,  239.07 ,  11.091"
        rArray(15) = "-6.000  , 0.40769 , 1301.6 ,  17.504 ,  193.01 ,  402.77 ,  0.97439 , 1.7596 ,  1.1535 ,  0.71452 , 97.426 ,  8.9944 ,  236.60 ,  11.132"
        rArray(16) = "-5.000  , 0.42180 , 1298.3 ,  18.086 ,  194.17 ,  403.16 ,  0.97868 , 1.7581 ,  1.1561 ,  0.71844 , 96.975 ,  9.0578 ,  234.15 ,  11.173"
        rArray(17) = "-4.000  , 0.43628 , 1295.0 ,  18.683 ,  195.33 ,  403.55 ,  0.98296 , 1.7566 ,  1.1586 ,  0.72243 , 96.524 ,  9.1218 ,  231.73 ,  11.214"
        rArray(18) = "-3.000  , 0.45113 , 1291.6 ,  19.296 ,  196.49 ,  403.93 ,  0.98723 , 1.7551 ,  1.1612 ,  0.72647 , 96.073 ,  9.1863 ,  229.34 ,  11.255"
        rArray(19) = "-2.000  , 0.46636 , 1288.3 ,  19.924 ,  197.66 ,  404.30 ,  0.99149 , 1.7536 ,  1.1638 ,  0.73057 , 95.622 ,  9.2513 ,  226.98 ,  11.297"
        rArray(20) = "-1.000  , 0.48198 , 1284.9 ,  20.569 ,  198.83 ,  404.68 ,  0.99575 , 1.7521 ,  1.1665 ,  0.73474 , 95.172 ,  9.3170 ,  224.64 ,  11.338"
        rArray(21) = "0.0000  , 0.49799 , 1281.5 ,  21.229 ,  200.00 ,  405.05 ,  1.0000  , 1.7507 ,  1.1692 ,  0.73897 , 94.721 ,  9.3832 ,  222.32 ,  11.380"
        rArray(22) = "1.0000  , 0.51439 , 1278.1 ,  21.907 ,  201.17 ,  405.42 ,  1.0042  , 1.7492 ,  1.1720 ,  0.74326 , 94.271 ,  9.4500 ,  220.04 ,  11.422"
        rArray(23) = "2.0000  , 0.53120 , 1274.7 ,  22.602 ,  202.35 ,  405.78 ,  1.0085  , 1.7478 ,  1.1748 ,  0.74763 , 93.821 ,  9.5175 ,  217.77 ,  11.464"
        rArray(24) = "3.0000  , 0.54842 , 1271.3 ,  23.314 ,  203.53 ,  406.14 ,  1.0127  , 1.7464 ,  1.1777 ,  0.75206 , 93.371 ,  9.5856 ,  215.53 ,  11.506"
        rArray(25) = "4.0000  , 0.56605 , 1267.8 ,  24.044 ,  204.71 ,  406.50 ,  1.0169  , 1.7450 ,  1.1806 ,  0.75657 , 92.921 ,  9.6543 ,  213.32 ,  11.548"
        rArray(26) = "5.0000  , 0.58411 , 1264.3 ,  24.792 ,  205.90 ,  406.85 ,  1.0212  , 1.7436 ,  1.1836 ,  0.76114 , 92.471 ,  9.7237 ,  211.12 ,  11.591"
        rArray(27) = "6.0000  , 0.60259 , 1260.8 ,  25.559 ,  207.09 ,  407.20 ,  1.0254  , 1.7422 ,  1.1866 ,  0.76580 , 92.021 ,  9.7939 ,  208.95 ,  11.633"
        rArray(28) = "7.0000  , 0.62151 , 1257.3 ,  26.345 ,  208.28 ,  407.54 ,  1.0296  , 1.7409 ,  1.1897 ,  0.77053 , 91.571 ,  9.8647 ,  206.80 ,  11.676"
        rArray(29) = "8.0000  , 0.64088 , 1253.8 ,  27.150 ,  209.47 ,  407.89 ,  1.0338  , 1.7395 ,  1.1929 ,  0.77534 , 91.121 ,  9.9363 ,  204.68 ,  11.719"
        rArray(30) = "9.0000  , 0.66068 , 1250.3 ,  27.975 ,  210.67 ,  408.22 ,  1.0380  , 1.7381 ,  1.1961 ,  0.78024 , 90.670 ,  10.009 ,  202.57 ,  11.763"
        rArray(31) = "10.000  , 0.68095 , 1246.7 ,  28.820 ,  211.87 ,  408.56 ,  1.0422  , 1.7368 ,  1.1993 ,  0.78522 , 90.220 ,  10.082 ,  200.48 ,  11.806"
        rArray(32) = "11.000  , 0.70167 , 1243.1 ,  29.685 ,  213.07 ,  408.89 ,  1.0463  , 1.7355 ,  1.2026 ,  0.79029 , 89.770 ,  10.156 ,  198.41 ,  11.850"
        rArray(33) = "12.000  , 0.72286 , 1239.5 ,  30.572 ,  214.28 ,  409.21 ,  1.0505  , 1.7341 ,  1.2060 ,  0.79545 , 89.320 ,  10.230 ,  196.37 ,  11.894"
        rArray(34) = "13.000  , 0.74453 , 1235.9 ,  31.480 ,  215.49 ,  409.53 ,  1.0547  , 1.7328 ,  1.2095 ,  0.80070 , 88.869 ,  10.306 ,  194.34 ,  11.939"
        rArray(35) = "14.000  , 0.76668 , 1232.2 ,  32.410 ,  216.70 ,  409.85 ,  1.0589  , 1.7315 ,  1.2130 ,  0.80605 , 88.419 ,  10.382 ,  192.33 ,  11.983"
        rArray(36) = "15.000  , 0.78931 , 1228.6 ,  33.362 ,  217.92 ,  410.16 ,  1.0630  , 1.7302 ,  1.2166 ,  0.81150 , 87.968 ,  10.460 ,  190.34 ,  12.028"
        rArray(37) = "16.000  , 0.81244 , 1224.9 ,  34.337 ,  219.14 ,  410.47 ,  1.0672  , 1.7289 ,  1.2202 ,  0.81706 , 87.517 ,  10.538 ,  188.37 ,  12.074"
        rArray(38) = "17.000  , 0.83607 , 1221.2 ,  35.336 ,  220.36 ,  410.78 ,  1.0714  , 1.7276 ,  1.2240 ,  0.82272 , 87.065 ,  10.618 ,  186.41 ,  12.120"
        rArray(39) = "18.000  , 0.86020 , 1217.4 ,  36.358 ,  221.59 ,  411.07 ,  1.0755  , 1.7263 ,  1.2278 ,  0.82849 , 86.614 ,  10.698 ,  184.47 ,  12.166"
        rArray(40) = "19.000  , 0.88485 , 1213.7 ,  37.405 ,  222.82 ,  411.37 ,  1.0797  , 1.7250 ,  1.2317 ,  0.83438 , 86.162 ,  10.779 ,  182.55 ,  12.212"
        rArray(41) = "20.000  , 0.91002 , 1209.9 ,  38.477 ,  224.06 ,  411.66 ,  1.0838  , 1.7238 ,  1.2356 ,  0.84038 , 85.710 ,  10.862 ,  180.64 ,  12.259"
        rArray(42) = "21.000  , 0.93572 , 1206.1 ,  39.575 ,  225.30 ,  411.94 ,  1.0880  , 1.7225 ,  1.2397 ,  0.84651 , 85.257 ,  10.945 ,  178.75 ,  12.306"
        rArray(43) = "22.000  , 0.96195 , 1202.3 ,  40.698 ,  226.54 ,  412.22 ,  1.0921  , 1.7212 ,  1.2438 ,  0.85277 , 84.805 ,  11.030 ,  176.88 ,  12.354"
        rArray(44) = "23.000  , 0.98872 , 1198.4 ,  41.849 ,  227.78 ,  412.50 ,  1.0962  , 1.7199 ,  1.2481 ,  0.85916 , 84.351 ,  11.116 ,  175.02 ,  12.403"
        rArray(45) = "24.000  , 1.0160  , 1194.6 ,  43.027 ,  229.04 ,  412.77 ,  1.1004  , 1.7187 ,  1.2524 ,  0.86569 , 83.898 ,  11.204 ,  173.18 ,  12.451"
        rArray(46) = "25.000  , 1.0439  , 1190.7 ,  44.232 ,  230.29 ,  413.03 ,  1.1045  , 1.7174 ,  1.2568 ,  0.87237 , 83.444 ,  11.292 ,  171.35 ,  12.501"
        rArray(47) = "26.000  , 1.0724  , 1186.7 ,  45.467 ,  231.55 ,  413.29 ,  1.1086  , 1.7162 ,  1.2614 ,  0.87919 , 82.989 ,  11.382 ,  169.53 ,  12.550"
        rArray(48) = "27.000  , 1.1014  , 1182.8 ,  46.730 ,  232.81 ,  413.54 ,  1.1128  , 1.7149 ,  1.2660 ,  0.88617 , 82.534 ,  11.473 ,  167.73 ,  12.601"
        rArray(49) = "28.000  , 1.1309  , 1178.8 ,  48.024 ,  234.08 ,  413.79 ,  1.1169  , 1.7136 ,  1.2708 ,  0.89331 , 82.078 ,  11.566 ,  165.94 ,  12.652"
        rArray(50) = "29.000  , 1.1611  , 1174.8 ,  49.349 ,  235.35 ,  414.03 ,  1.1210  , 1.7124 ,  1.2757 ,  0.90063 , 81.622 ,  11.660 ,  164.17 ,  12.703"
        rArray(51) = "30.000  , 1.1919  , 1170.7 ,  50.705 ,  236.62 ,  414.26 ,  1.1252  , 1.7111 ,  1.2807 ,  0.90812 , 81.165 ,  11.756 ,  162.40 ,  12.756"
        rArray(52) = "31.000  , 1.2232  , 1166.7 ,  52.093 ,  237.90 ,  414.49 ,  1.1293  , 1.7099 ,  1.2858 ,  0.91580 , 80.708 ,  11.854 ,  160.65 ,  12.809"
        rArray(53) = "32.000  , 1.2552  , 1162.6 ,  53.515 ,  239.19 ,  414.71 ,  1.1334  , 1.7086 ,  1.2911 ,  0.92367 , 80.250 ,  11.953 ,  158.92 ,  12.863"
        rArray(54) = "33.000  , 1.2878  , 1158.4 ,  54.971 ,  240.48 ,  414.93 ,  1.1375  , 1.7074 ,  1.2965 ,  0.93174 , 79.791 ,  12.054 ,  157.19 ,  12.917"
        rArray(55) = "34.000  , 1.3210  , 1154.3 ,  56.461 ,  241.77 ,  415.14 ,  1.1417  , 1.7061 ,  1.3020 ,  0.94003 , 79.332 ,  12.157 ,  155.48 ,  12.972"
        rArray(56) = "35.000  , 1.3548  , 1150.1 ,  57.988 ,  243.07 ,  415.34 ,  1.1458  , 1.7048 ,  1.3077 ,  0.94854 , 78.871 ,  12.262 ,  153.78 ,  13.029"
        rArray(57) = "36.000  , 1.3892  , 1145.8 ,  59.551 ,  244.38 ,  415.54 ,  1.1499  , 1.7036 ,  1.3136 ,  0.95728 , 78.410 ,  12.369 ,  152.08 ,  13.086"
        rArray(58) = "37.000  , 1.4243  , 1141.6 ,  61.152 ,  245.69 ,  415.72 ,  1.1541  , 1.7023 ,  1.3197 ,  0.96627 , 77.948 ,  12.478 ,  150.40 ,  13.143"
        rArray(59) = "38.000  , 1.4601  , 1137.3 ,  62.792 ,  247.00 ,  415.91 ,  1.1582  , 1.7010 ,  1.3259 ,  0.97551 , 77.485 ,  12.589 ,  148.73 ,  13.202"
        rArray(60) = "39.000  , 1.4965  , 1132.9 ,  64.472 ,  248.32 ,  416.08 ,  1.1623  , 1.6998 ,  1.3323 ,  0.98503 , 77.021 ,  12.703 ,  147.07 ,  13.262"
        rArray(61) = "40.000  , 1.5336  , 1128.5 ,  66.193 ,  249.65 ,  416.25 ,  1.1665  , 1.6985 ,  1.3389 ,  0.99483 , 76.556 ,  12.819 ,  145.42 ,  13.323"
        rArray(62) = "41.000  , 1.5713  , 1124.1 ,  67.956 ,  250.98 ,  416.40 ,  1.1706  , 1.6972 ,  1.3458 ,  1.0049  , 76.090 ,  12.937 ,  143.78 ,  13.385"
        rArray(63) = "42.000  , 1.6098  , 1119.6 ,  69.762 ,  252.32 ,  416.55 ,  1.1747  , 1.6959 ,  1.3528 ,  1.0154  , 75.623 ,  13.059 ,  142.15 ,  13.449"
        rArray(64) = "43.000  , 1.6489  , 1115.1 ,  71.614 ,  253.66 ,  416.70 ,  1.1789  , 1.6946 ,  1.3601 ,  1.0261  , 75.155 ,  13.183 ,  140.53 ,  13.513"
        rArray(65) = "44.000  , 1.6887  , 1110.6 ,  73.511 ,  255.01 ,  416.83 ,  1.1830  , 1.6933 ,  1.3677 ,  1.0372  , 74.685 ,  13.310 ,  138.91 ,  13.579"
        rArray(66) = "45.000  , 1.7292  , 1106.0 ,  75.457 ,  256.36 ,  416.95 ,  1.1872  , 1.6919 ,  1.3755 ,  1.0487  , 74.215 ,  13.440 ,  137.31 ,  13.646"
        rArray(67) = "46.000  , 1.7704  , 1101.4 ,  77.451 ,  257.73 ,  417.07 ,  1.1913  , 1.6906 ,  1.3836 ,  1.0606  , 73.743 ,  13.573 ,  135.71 ,  13.715"
        rArray(68) = "47.000  , 1.8124  , 1096.7 ,  79.496 ,  259.10 ,  417.18 ,  1.1955  , 1.6893 ,  1.3920 ,  1.0729  , 73.269 ,  13.710 ,  134.12 ,  13.785"
        rArray(69) = "48.000  , 1.8551  , 1091.9 ,  81.593 ,  260.47 ,  417.27 ,  1.1997  , 1.6879 ,  1.4007 ,  1.0857  , 72.795 ,  13.851 ,  132.54 ,  13.857"
        rArray(70) = "49.000  , 1.8985  , 1087.1 ,  83.745 ,  261.85 ,  417.36 ,  1.2038  , 1.6866 ,  1.4097 ,  1.0989  , 72.318 ,  13.995 ,  130.96 ,  13.930"
        rArray(71) = "50.000  , 1.9427  , 1082.3 ,  85.952 ,  263.25 ,  417.44 ,  1.2080  , 1.6852 ,  1.4191 ,  1.1126  , 71.841 ,  14.143 ,  129.39 ,  14.006"
        rArray(72) = "51.000  , 1.9876  , 1077.4 ,  88.217 ,  264.64 ,  417.50 ,  1.2122  , 1.6838 ,  1.4289 ,  1.1269  , 71.361 ,  14.296 ,  127.83 ,  14.083"
        rArray(73) = "52.000  , 2.0333  , 1072.4 ,  90.542 ,  266.05 ,  417.56 ,  1.2164  , 1.6824 ,  1.4391 ,  1.1418  , 70.880 ,  14.453 ,  126.27 ,  14.162"
        rArray(74) = "53.000  , 2.0798  , 1067.4 ,  92.929 ,  267.46 ,  417.60 ,  1.2206  , 1.6810 ,  1.4497 ,  1.1572  , 70.397 ,  14.614 ,  124.72 ,  14.243"
        rArray(75) = "54.000  , 2.1270  , 1062.3 ,  95.381 ,  268.89 ,  417.63 ,  1.2248  , 1.6795 ,  1.4608 ,  1.1734  , 69.913 ,  14.781 ,  123.17 ,  14.326"
        rArray(76) = "55.000  , 2.1751  , 1057.2 ,  97.899 ,  270.32 ,  417.65 ,  1.2291  , 1.6781 ,  1.4724 ,  1.1902  , 69.426 ,  14.953 ,  121.63 ,  14.411"
        rArray(77) = "56.000  , 2.2239  , 1052.0 ,  100.49 ,  271.76 ,  417.66 ,  1.2333  , 1.6766 ,  1.4845 ,  1.2078  , 68.938 ,  15.130 ,  120.09 ,  14.499"
        rArray(78) = "57.000  , 2.2736  , 1046.7 ,  103.15 ,  273.21 ,  417.65 ,  1.2376  , 1.6751 ,  1.4972 ,  1.2263  , 68.447 ,  15.314 ,  118.56 ,  14.590"
        rArray(79) = "58.000  , 2.3240  , 1041.3 ,  105.88 ,  274.66 ,  417.63 ,  1.2418  , 1.6736 ,  1.5105 ,  1.2456  , 67.954 ,  15.503 ,  117.03 ,  14.683"
        rArray(80) = "59.000  , 2.3753  , 1035.9 ,  108.70 ,  276.13 ,  417.60 ,  1.2461  , 1.6720 ,  1.5245 ,  1.2658  , 67.459 ,  15.700 ,  115.51 ,  14.779"
        rArray(81) = "60.000  , 2.4275  , 1030.4 ,  111.59 ,  277.61 ,  417.55 ,  1.2504  , 1.6705 ,  1.5392 ,  1.2872  , 66.962 ,  15.903 ,  113.98 ,  14.878"
        rArray(82) = "61.000  , 2.4805  , 1024.8 ,  114.57 ,  279.10 ,  417.49 ,  1.2547  , 1.6689 ,  1.5547 ,  1.3096  , 66.462 ,  16.114 ,  112.46 ,  14.980"
        rArray(83) = "62.000  , 2.5343  , 1019.1 ,  117.64 ,  280.60 ,  417.41 ,  1.2591  , 1.6672 ,  1.5710 ,  1.3333  , 65.960 ,  16.333 ,  110.94 ,  15.086"
        rArray(84) = "63.000  , 2.5891  , 1013.3 ,  120.81 ,  282.12 ,  417.31 ,  1.2634  , 1.6656 ,  1.5883 ,  1.3583  , 65.455 ,  16.561 ,  109.42 ,  15.195"
        rArray(85) = "64.000  , 2.6447  , 1007.4 ,  124.07 ,  283.64 ,  417.20 ,  1.2678  , 1.6639 ,  1.6066 ,  1.3848  , 64.947 ,  16.798 ,  107.90 ,  15.308"
        rArray(86) = "65.000  , 2.7012  , 1001.4 ,  127.43 ,  285.18 ,  417.06 ,  1.2722  , 1.6622 ,  1.6259 ,  1.4128  , 64.437 ,  17.045 ,  106.39 ,  15.426"
        rArray(87) = "66.000  , 2.7586  , 995.34 ,  130.90 ,  286.74 ,  416.91 ,  1.2766  , 1.6604 ,  1.6465 ,  1.4427  , 63.924 ,  17.303 ,  104.87 ,  15.547"
        rArray(88) = "67.000  , 2.8169  , 989.13 ,  134.49 ,  288.30 ,  416.74 ,  1.2810  , 1.6586 ,  1.6683 ,  1.4745  , 63.407 ,  17.572 ,  103.35 ,  15.674"
        rArray(89) = "68.000  , 2.8761  , 982.80 ,  138.19 ,  289.88 ,  416.55 ,  1.2855  , 1.6568 ,  1.6917 ,  1.5084  , 62.888 ,  17.853 ,  101.82 ,  15.805"
        rArray(90) = "69.000  , 2.9363  , 976.34 ,  142.02 ,  291.48 ,  416.33 ,  1.2900  , 1.6549 ,  1.7166 ,  1.5447  , 62.366 ,  18.148 ,  100.30 ,  15.942"
        rArray(91) = "70.000  , 2.9974  , 969.74 ,  145.99 ,  293.10 ,  416.09 ,  1.2945  , 1.6529 ,  1.7434 ,  1.5837  , 61.840 ,  18.456 ,  98.767 ,  16.084"

        ' This is set before any range check, so the name stays filled even on the error
        ' exits.
        ARI.RefrigNam = "R22"

        Dim RowTemp, ViscGas, ViscLiq As Single
        Dim Pressione As String
        'gj.1.1
        If ARI.HeatOrCool = 2 Then
            'Caso FreonCap
            If ARI.TE < -20 Or CInt(ARI.TE) > 65 Or CInt(ARI.TU) < -20 Or CInt(ARI.TU) > 70 Then
                ' On every error exit, GasInFract, InletSaturTemp and RefrigNam are left out
                ' of this reset. ErCode is written only on failure, so after a successful call
                ' it keeps whatever the caller left in it.
                ARI.ErCode = "048"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            ' CInt rounds to the nearest whole degree, with halves going to even: TE = 2.5 uses the 2 row
            ' and 3.5 the 4 row. TE off rows -20 to 65 and TU off rows -20 to 70 are rejected above, so
            ' TE + 1, TE + 5 and TU all land on table rows.
            FreonDataMaa = rArray(CInt(ARI.TE) + 21)
            FreonDataUp = rArray(CInt(ARI.TE) + 22)
            ' Row TE + 5 is used only for the design pressure and as the start of the TempMax
            ' search.
            FreonDataUM = rArray(CInt(ARI.TE) + 5 + 21)
            FreonDataUMa = rArray(CInt(ARI.TU) + 21)

            TempEMin = ARI.TE
            TempUMax = ARI.TU
            ViscGas = Val(Mid(FreonDataMaa, 131, 6)) ' Viscosità gas poise
            ViscLiq = Val(Mid(FreonDataMaa, 121, 6)) ' Viscosità liq poise
            DensGas = Val(Mid(FreonDataMaa, 31, 7)) ' Gas Density kg/m3
            DensLiq = Val(Mid(FreonDataMaa, 21, 6)) ' Liq Density kg/m3
            CondLiq = Val(Mid(FreonDataMaa, 101, 6)) ' Conduc. W/mgrd
            CpGas = Val(Mid(FreonDataMaa, 91, 6))
            CpLiq = Val(Mid(FreonDataMaa, 81, 6))
            EntLiq = Val(Mid(FreonDataMaa, 41, 6))
            EntGas = Val(Mid(FreonDataMaa, 51, 6))
            EntLiqU = Val(Mid(FreonDataUMa, 41, 6))
            PressSat = Val(Mid(FreonDataMaa, 11, 6))
            PressSatUp = Val(Mid(FreonDataUp, 11, 6))
            ARI.GasViscoPoise = ViscGas / 100000
            ARI.ViscoPoise = ViscLiq / 100000
            ARI.GasDensity = DensGas / 1000
            ARI.LiqDensity = DensLiq / 1000
            ARI.LiqHeatCapac = CpLiq / 4.1868 ' Cp liquido kcal
            ARI.CpRefGas = CpGas / 4.1868 ' Cp gas kcal
            ' Worked example at TE = -20: 103.77 / 1000 * 0.86 = 0.0892. The slope below uses the TE + 1
            ' row; at TE = 0 it gives (0.5143 - 0.4979) * 101.972 = 1.672.
            ARI.LiqConduct = CondLiq / 1000 * 0.86 ' Q9
            ' mmH2o da saturaz temp erogaz 
            ARI.mH2oPerGrado = (PressSatUp - PressSat) * 101.972 / 1
            ' calore latente a saturazione
            ARI.EvapoDeltEnt = (EntGas - EntLiq) / 4.1868
            ' EntLiqU is the liquid enthalpy at TU, so FreonDJ is the enthalpy gain from liquid at TU to
            ' vapour at TE. The latent heat above at TE = 0 is (405.05 - 200.00) / 4.1868 = 48.98.
            ARI.FreonDJ = (EntGas - EntLiqU) / 4.1868
            ARI.GasOutFract = 1
            ARI.EnvelopDrop = 0
            ' This is the inlet vapour fraction from the enthalpy balance with an outlet fraction of 1. At
            ' TE = 0 and TU = 40: FreonDJ = (405.05 - 249.65) / 4.1868 = 37.12, and GasInFract = 1 - 37.12
            ' / 48.98 = 0.242. EvapoDeltEnt is nonzero on every table row, because gas enthalpy exceeds
            ' liquid enthalpy throughout.
            ARI.GasInFract = ARI.GasOutFract - ARI.FreonDJ / ARI.EvapoDeltEnt ' titolo di vapore
            ' Math.Abs makes this true when TU lies within 5 degrees of FluidSaturTemp on
            ' either side. The block then replaces the FreonDJ, GasInFract and GasOutFract
            ' just computed, so it has to stay after them.
            If Math.Abs(ARI.TU - ARI.FluidSaturTemp) < 5 Then
                'isoterma Tu < temp saturaz meno 5
                TempUMax = ARI.TU
                'qui entra se tipo freon dry-ECO
                ARI.FreonDJ = ARI.EvapoDeltEnt / DecP(ARI.Dati.Ricircolo)
                ARI.GasInFract = 0
                ARI.GasOutFract = 1 / DecP(ARI.Dati.Ricircolo)
            End If
            ' EnvelopDrop was set to 0 above, so here InletSaturTemp always equals
            ' FluidSaturTemp.
            ARI.InletSaturTemp = ARI.FluidSaturTemp - ARI.EnvelopDrop * (1 - ARI.GasInFract) ' temp saturaz ingr compress
            ' PressSat times 10; at TE = 0, 0.4979 gives 4.979.
            PressFreon = PressSat * 10
            ' Design pressure is (saturation pressure at TE + 5, times 10, minus 1) times 1.15. At TE = 0
            ' the 5 row gives (5.841 - 1) * 1.15 = 5.567, which the check below raises to 10.
            Pressione = (Val(Mid(FreonDataUM, 11, 6)) * 10 - 1) * 1.15
            ARI.PreMax = VirgP(Pressione)
            ' Val reads only a period as the decimal separator and stops at the first other
            ' character. Both limit checks therefore depend on the text VirgP returns.
            PsPrj = Val(ARI.PreMax)
            ' The 28 limit is tested before the lower clamp to 10, on the value as read back from PreMax.
            If PsPrj > 28 Then 'gj.4.2
                ' This is the same reset as the range error; fields filled before this point
                ' are zeroed again.
                ARI.ErCode = "084"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND - Ps max"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            RowTemp = Val(Mid(FreonDataUM, 1, 6))
            ' Below 10 the design values are fixed at 10 and 26. The search below would also give 26 for
            ' 10: row 27 yields 1.1014 * 10 - 1 = 10.014, which is >= 10, while row 26 yields 9.724.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "26"  'gj.4.2
                PsPrj = 10
                TsPrj = 26
            Else
                ' This steps up one degree at a time from the start row, converting each row's pressure like
                ' the design pressure but without the 1.15. The loop has no row limit of its own and ends only
                ' when a row reaches PreMax; rows past 70 are Nothing.
                Do
                    RowTemp = RowTemp + 1
                    FreonDataPs = rArray(RowTemp + 21)
                    PresLoop = Val(Mid(FreonDataPs, 11, 6)) * 10 - 1
                    If PresLoop >= Val(ARI.PreMax) Then Exit Do
                Loop
                ' The loop stops on the first row at or above PreMax; stepping back one leaves the highest
                ' whole degree still below it. With PreMax 16.49 and a start at 40, it tests 41 to 46, exits
                ' at 46 (16.704) and keeps 45.
                RowTemp = RowTemp - 1
                ' From here on, Pressione holds a temperature.
                Pressione = RowTemp
                ARI.TempMax = VirgP(Pressione)
                TsPrj = RowTemp
            End If
        Else
            'Caso FreonCda
            If ARI.TU > 70 Or CInt(ARI.TE) < -19 Then
                ' maggiore estremo superiore
                ARI.ErCode = "048"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            ' TU above 70 and TE below -19 are rejected above, since this branch reads rows TE and
            ' TE - 1. TU enters only through the superheat term below.
            FreonDataMaa = rArray(CInt(ARI.TE) + 21)
            ' This is the previous degree, so mH2oPerGrado here is a backward difference: at TE = 40,
            ' (1.5336 - 1.4965) * 101.972 = 3.783.
            FreonDataUp = rArray(CInt(ARI.TE) - 1 + 21)
            TempEMin = ARI.TE
            ViscGas = Val(Mid(FreonDataMaa, 131, 6)) ' Viscosità gas poise
            ViscLiq = Val(Mid(FreonDataMaa, 121, 6)) ' Viscosità liq poise
            DensGas = Val(Mid(FreonDataMaa, 31, 7)) ' Gas Density kg/m3
            DensLiq = Val(Mid(FreonDataMaa, 21, 6)) ' Liq Density kg/m3
            CondLiq = Val(Mid(FreonDataMaa, 101, 6)) ' Conduc. W/mgrd
            CpGas = Val(Mid(FreonDataMaa, 91, 6))
            CpLiq = Val(Mid(FreonDataMaa, 81, 6))
            EntLiq = Val(Mid(FreonDataMaa, 41, 6))
            EntGas = Val(Mid(FreonDataMaa, 51, 6))
            PressSat = Val(Mid(FreonDataMaa, 11, 6))
            PressSatUp = Val(Mid(FreonDataUp, 11, 6))
            ARI.GasViscoPoise = ViscGas / 100000
            ARI.ViscoPoise = ViscLiq / 100000
            ARI.GasDensity = DensGas / 1000
            ARI.LiqDensity = DensLiq / 1000
            ARI.LiqHeatCapac = CpLiq / 4.1868 ' Cp liquido kcal
            ARI.CpRefGas = CpGas / 4.1868 ' Cp gas kcal
            ARI.LiqConduct = CondLiq / 1000 * 0.86 ' Q9
            ' mmH2o da saturaz temp erogaz 
            ARI.mH2oPerGrado = (PressSat - PressSatUp) * 101.972 / 1
            ' calore latente a saturazione
            ARI.EvapoDeltEnt = (EntGas - EntLiq) / 4.1868
            'calore da saturazione a fine compress.
            ARI.EnvelopDrop = 0
            ' Latent heat plus gas heating from FluidSaturTemp to TU at CpRefGas. With TE = 40,
            ' FluidSaturTemp 40 and TU = 70: 166.60 / 4.1868 = 39.79, plus 0.9948 / 4.1868 * 30 = 7.13,
            ' gives 46.92.
            ARI.FreonDJ = ARI.EvapoDeltEnt + ARI.CpRefGas * (ARI.TU - ARI.FluidSaturTemp)
            'calcolo pressione freon se temp free e incondensabili zero
            PressFreon = PressSat * 10
            ' Here the design pressure comes from TE itself, not TE + 5: at TE = 40, (15.336 - 1) * 1.15 =
            ' 16.49.
            Pressione = (PressFreon - 1) * 1.15
            ARI.PreMax = VirgP(Pressione)
            PsPrj = Val(ARI.PreMax)
            If PsPrj > 28 Then 'gj.4.2
                ARI.ErCode = "084"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND - Ps max"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            ' The search starts from the TE row, the same row the design pressure came from.
            RowTemp = Val(Mid(FreonDataMaa, 1, 6))
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "26"  'gj.4.2
                PsPrj = 10
                TsPrj = 26
            Else
                Do
                    RowTemp = RowTemp + 1
                    FreonDataPs = rArray(RowTemp + 21)
                    PresLoop = Val(Mid(FreonDataPs, 11, 6)) * 10 - 1
                    If PresLoop >= Val(ARI.PreMax) Then Exit Do
                Loop
                RowTemp = RowTemp - 1
                Pressione = RowTemp
                ARI.TempMax = VirgP(Pressione)
                TsPrj = RowTemp
            End If
        End If

    End Sub

End Class
